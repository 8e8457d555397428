''' <summary>
''' Session request with a verification code, a club number and an untyped tdCalls collection,
''' created empty.
''' </summary>
Public Class TdCallRequest
    Inherits SessionCommunicationRequest
    Public Property verificationCode As String
    Public Property clubNumber As String
    Public Property tdCalls As New Collection
End Class
