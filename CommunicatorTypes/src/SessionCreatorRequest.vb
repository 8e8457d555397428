''' <summary>
''' Names the club and new session (inherited internalid), with its name, start date, start time and
''' bcsversion, all as strings.
''' </summary>
Public Class SessionCreatorRequest
    Inherits SessionCommunicationRequest
    Public Property verificationCode As String
    Public Property clubNumber As String
    Public Property name As String
    Public Property startDate As String
    Public Property startTime As String
    Public Property bcsversion As String
End Class
