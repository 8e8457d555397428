''' <summary>
''' Adds nothing to CommunicationResult: only Success and Errors come back.
''' </summary>
Public Class SessionCreatorResult
    Inherits CommunicationResult
End Class
