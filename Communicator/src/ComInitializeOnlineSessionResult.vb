''' <summary>
''' Read-only COM view over a CommunicationResult.
''' </summary>
<ComClass(ComInitializeOnlineSessionResult.ClassId, ComInitializeOnlineSessionResult.InterfaceId, ComInitializeOnlineSessionResult.EventsId)>
Public Class ComInitializeOnlineSessionResult

    '' These  GUIDs provide the COM identity for this class 
    '' and its COM interfaces. 
    '' If you change them, existing clients will no longer be able to 
    '' access the class. 
    Public Const ClassId As String = "ee2a6277-b0e6-4ef6-8784-8686c23552b4"
    Public Const InterfaceId As String = "a3ecd5b6-964d-416b-bfeb-cb56d86e864d"
    Public Const EventsId As String = "56ca54f6-3e8f-4ffe-9143-47f86c49a913"

    Private _initializeResult As CommunicationResult

    Public Sub New()
        MyBase.New()
        _initializeResult = New CommunicationResult()
    End Sub

    Public Sub New(result As CommunicationResult)
        _initializeResult = result
    End Sub

    ''' <summary>
    ''' Writes are ignored, so Success always reports the wrapped result.
    ''' </summary>
    Public Property Success As Boolean
        Get
            Success = _initializeResult.Success
        End Get
        Set(value As Boolean)
            ' intentionally left empty.
        End Set
    End Property

    ''' <summary>
    ''' Reads return a copied array. A write replaces the whole list.
    ''' </summary>
    Public Property Errors As String()
        Get
            Errors = _initializeResult.Errors.ToArray()
        End Get
        Set(value As String())
            _initializeResult.Errors = value.ToList()
        End Set
    End Property

End Class
