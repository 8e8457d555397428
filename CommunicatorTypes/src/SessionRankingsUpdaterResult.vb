''' <summary>
''' Result type for rankings updates, adding no members to CommunicationResult.
''' </summary>
Public Class SessionRankingsUpdaterResult
   Inherits CommunicationResult
End Class
