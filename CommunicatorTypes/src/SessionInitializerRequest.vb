''' <summary>
''' Session request with a verification code, a club number and five untyped collections, each
''' created empty with the object so items can be added straight away.
''' </summary>
Public Class SessionInitializerRequest
    Inherits SessionCommunicationRequest
    Public Property verificationCode As String
    Public Property clubNumber As String 
    Public Property sections As New Collection
    Public Property players As New Collection
    Public Property handrecords As New Collection
    Public Property boardAnalysis As New Collection
    Public Property movements As New Collection
End Class
