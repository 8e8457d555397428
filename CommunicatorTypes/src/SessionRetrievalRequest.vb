''' <summary>
''' Session request that identifies a session by verification code, club number and name.
''' </summary>
Public Class SessionRetrievalRequest
    Inherits SessionCommunicationRequest
    Public Property verificationCode as String
    Public Property clubNumber as String
    Public Property name as String
End Class
