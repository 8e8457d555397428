''' <summary>
''' Read-only COM view over a RetrieveOnlineSessionsResult.
''' </summary>
<ComClass(ComGetOnlineSessionsResult.ClassId, ComGetOnlineSessionsResult.InterfaceId, ComGetOnlineSessionsResult.EventsId)>
Public Class ComGetOnlineSessionsResult

    '' These  GUIDs provide the COM identity for this class 
    '' and its COM interfaces. 
    '' If you change them, existing clients will no longer be able to 
    '' access the class. 
    Public Const ClassId As String = "780b949f-9ec4-428e-9eda-a5fc8ed69633"
    Public Const InterfaceId As String = "3bfb2bea-5051-4325-83d8-3ea720e4aa49"
    Public Const EventsId As String = "adef3c88-4be3-464d-a56c-25617cf0735b"

    Private _sessionsResult As RetrieveOnlineSessionsResult

    Public Sub New()
        MyBase.New()
        _sessionsResult = New RetrieveOnlineSessionsResult()
    End Sub

    Public Sub New(result As RetrieveOnlineSessionsResult)
        _sessionsResult = result
    End Sub

    ''' <summary>
    ''' Writes are ignored, so Success always reports the wrapped result.
    ''' </summary>
    Public Property Success As Boolean
        Get
            Success = _sessionsResult.Success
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
            Errors = _sessionsResult.Errors.ToArray()
        End Get
        Set(value As String())
            _sessionsResult.Errors = value.ToList()
        End Set
    End Property

    ''' <summary>
    ''' The club's online events, wrapped anew on each read.
    ''' </summary>
    Public ReadOnly Property Events As ComEvent()
        Get
            Return _sessionsResult.Events.Select(Function(ev) New ComEvent(ev)).ToArray()
        End Get
    End Property

End Class
