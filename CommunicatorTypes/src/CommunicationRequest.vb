''' <summary>
''' Base of every request that ApiClient posts.
''' </summary>
Public Class CommunicationRequest
End Class
