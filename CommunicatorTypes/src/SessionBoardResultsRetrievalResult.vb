''' <summary>
''' Adds ResultType text and a list of board results that starts empty.
''' </summary>
Public Class SessionBoardResultsRetrievalResult
    Inherits CommunicationResult
    Public Property ResultType As String
    Public Property BoardResults As New List(Of boardresult)
End Class
