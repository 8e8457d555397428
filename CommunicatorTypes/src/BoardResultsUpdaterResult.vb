''' <summary>
''' Adds nothing to CommunicationResult: only Success and Errors come back.
''' </summary>
Public Class BoardResultsUpdaterResult
    Inherits CommunicationResult
End Class
