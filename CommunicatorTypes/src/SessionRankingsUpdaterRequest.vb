''' <summary>
''' Session request with a verification code, a club number and an untyped rankings collection,
''' created empty.
''' </summary>
Public Class SessionRankingsUpdaterRequest
    Inherits SessionCommunicationRequest

    Public Property verificationCode As String
    Public Property clubNumber As String
    Public Property rankings As New Collection
End Class
