''' <summary>
''' Result type for session initialization, adding no members to CommunicationResult.
''' </summary>
Public Class SessionInitializerResult
    Inherits CommunicationResult
End Class
