''' <summary>
''' Names the club and, through the inherited internalid, the session to finish.
''' </summary>
Public Class SessionFinisherRequest
    Inherits SessionCommunicationRequest
    Public Property verificationCode As String
    Public Property clubNumber As String
End Class
