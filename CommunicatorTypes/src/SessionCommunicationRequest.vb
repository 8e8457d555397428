''' <summary>
''' A request about one session, which the club's scoring program names by its internalid.
''' </summary>
Public Class SessionCommunicationRequest
    Inherits CommunicationRequest
    Public Property internalid As String
End Class
