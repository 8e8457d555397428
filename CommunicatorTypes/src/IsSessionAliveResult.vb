''' <summary>
''' Adds nothing to CommunicationResult: only Success and Errors come back.
''' </summary>
Public Class IsSessionAliveResult
    Inherits CommunicationResult
End Class
