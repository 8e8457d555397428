''' <summary>
''' Names the club and, through the inherited internalid, the session, plus a resultQueue string.
''' </summary>
Public Class SessionBoardResultsRetrievalRequest
    Inherits SessionCommunicationRequest
    Public Property verificationCode As String
    Public Property clubNumber As String
    Public Property resultQueue As String
End Class
