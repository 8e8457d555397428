''' <summary>
''' The club's online events.
''' </summary>
Public Class RetrieveOnlineSessionsResult
    Inherits CommunicationResult
    Public Property Events As New List(Of [Event])
End Class
