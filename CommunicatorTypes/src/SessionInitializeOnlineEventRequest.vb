''' <summary>
''' Session request carrying a verification code, club number, online event GUID and a list of
''' sections, each pairing a section number with a round duration.
''' </summary>
Public Class SessionInitializeOnlineEventRequest
    Inherits SessionCommunicationRequest
    
    Public Property verificationCode As String
    Public Property clubNumber As String 
    Public Property onlineEventGuid As String
    Public Property sections As List(Of Section)

    Private _internalId As String


    Public Class Section
        Public Property sectionNumber As Integer
        Public Property roundDuration As Integer
    End Class
End Class
