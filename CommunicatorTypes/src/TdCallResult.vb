''' <summary>
''' Result type for tdCalls requests, adding no members to CommunicationResult.
''' </summary>
Public Class TdCallResult
    Inherits CommunicationResult
End Class
