''' <summary>
''' Result with the same two members as SessionRetrievalResult: a type string and a request.
''' </summary>
Public Class SlowResponseResult
    Inherits CommunicationResult 
    Public Property ResultType As String
    Public Property Result As SessionRetrievalRequest

End Class
