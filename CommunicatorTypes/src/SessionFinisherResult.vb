''' <summary>
''' Adds nothing to CommunicationResult: only Success and Errors come back.
''' </summary>
Public Class SessionFinisherResult
    Inherits CommunicationResult
End Class
