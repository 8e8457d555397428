''' <summary>
''' Names only the club, by number and verification code; it has no internalid.
''' </summary>
Public Class IsSessionAliveRequest
    Inherits CommunicationRequest
    Public Property verificationCode As String
    Public Property clubNumber As String
End Class
