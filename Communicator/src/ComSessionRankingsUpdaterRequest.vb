''' <summary>
''' Carries the rankings a COM client sends for a session, together with its internal id, club
''' number and verification code. The rankings collection starts empty with each instance. Items can
''' be added through the getter, or the whole collection can be swapped through the setter, and
''' neither path checks item types or Nothing.
''' </summary>
<ComClass(ComSessionRankingsUpdaterRequest.ClassId, ComSessionRankingsUpdaterRequest.InterfaceId, ComSessionRankingsUpdaterRequest.EventsId)> _
Public Class ComSessionRankingsUpdaterRequest

    '' These  GUIDs provide the COM identity for this class 
    '' and its COM interfaces. 
    '' If you change them, existing clients will no longer be able to 
    '' access the class. 
    Public Const ClassId As String = "8ef0f4db-18f6-4e26-9853-3cbc3d2c84d6"
    Public Const InterfaceId As String = "1f083bae-f584-460d-ba20-b3e70387652d"
    Public Const EventsId As String = "cd11e1ce-07c6-4224-a32b-34d3459b5418"

    Private _internalid As String
    Private _clubNumber As String
    Private _verificationCode As String
    ''' <summary>
    ''' Created at construction, so rankings.Add works on a new instance without setup; assigning
    ''' Nothing through the setter makes later adds throw.
    ''' </summary>
    Private _rankings As New Collection

    Public Property internalid As String
        Get
            internalid = _internalid
        End Get
        Set(value As String)
            _internalid = value
        End Set
    End Property

    Public Property verificationCode As String
        Get
            verificationCode = _verificationCode
        End Get
        Set(value As String)
            _verificationCode = value
        End Set
    End Property

    Public Property clubNumber As String
        Get
            clubNumber = _clubNumber
        End Get
        Set(value As String)
            _clubNumber = value
        End Set
    End Property


    Public Property rankings As Collection
        Get
            rankings = _rankings
        End Get
        Set(value As Collection)
            _rankings = value
        End Set
    End Property
End Class
