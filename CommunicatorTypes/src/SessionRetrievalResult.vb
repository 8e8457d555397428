''' <summary>
''' Result carrying a result-type string and a SessionRetrievalRequest as its payload.
''' </summary>
Public Class SessionRetrievalResult
    Inherits CommunicationResult 

    Public Property ResultType As String
    Public Property Result As SessionRetrievalRequest
End Class
