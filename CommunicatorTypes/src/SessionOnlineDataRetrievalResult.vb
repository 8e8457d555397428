''' <summary>
''' Adds ResultType, plus board result and OnlinePlayer lists that start empty rather than Nothing.
''' </summary>
Public Class SessionOnlineDataRetrievalResult
    Inherits CommunicationResult
    Public Property ResultType As String
    Public Property BoardResults As New List(Of boardresult)
    Public Property Players As New List(Of OnlinePlayer)
End Class
