''' <summary>
''' Holds a tdCalls request for COM: clubNumber, verificationCode and internalid as strings, plus a
''' VB Collection of calls. No constructor is declared, so VB supplies the parameterless one. The
''' Collection is created at field initialisation, so tdCalls starts empty rather than Nothing.
''' </summary>
<ComClass(ComTdCallsRequest.ClassId,
    ComTdCallsRequest.InterfaceId,
    ComTdCallsRequest.EventsId)>
Public Class ComTdCallsRequest

    Public Const ClassId As String = "ab805a9b-6dea-4249-86b8-f82dc51b649b"
    Public Const InterfaceId As String = "11b11b35-b57d-466c-b002-57b05e5eeca0"
    Public Const EventsId As String = "abcb22f0-e138-4aa6-ba05-6d3f3d35beba"

    Private _clubNumber As String
    Private _verificationCode As String
    Private _internalid As String
    ''' <summary>
    ''' The getter hands out this same instance, so items a client adds through it stay in the
    ''' request. The Collection is 1-based and accepts any object, and nothing here checks what an
    ''' item holds.
    ''' </summary>
    Private _tdCalls As New Collection

    Public Property clubNumber() As String
        Get
            Return _clubNumber
        End Get
        Set(ByVal value As String)
            _clubNumber = value
        End Set
    End Property

    Public Property verificationCode() As String
        Get
            Return _verificationCode
        End Get
        Set(ByVal value As String)
            _verificationCode = value
        End Set
    End Property

    Public Property internalid() As String
        Get
            Return _internalid
        End Get
        Set(ByVal value As String)
            _internalid = value
        End Set
    End Property

    Public Property tdCalls() As Collection
        Get
            Return _tdCalls
        End Get
        Set(ByVal value As Collection)
            ' Replaces the whole Collection. After Nothing is assigned, tdCalls returns Nothing.
            _tdCalls = value
        End Set
    End Property

End Class
