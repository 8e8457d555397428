''' <summary>
''' Asks for the club's online events.
''' </summary>
<ComClass(ComGetOnlineSessionsRequest.ClassId, ComGetOnlineSessionsRequest.InterfaceId, ComGetOnlineSessionsRequest.EventsId)>
Public Class ComGetOnlineSessionsRequest

    ''' <summary>
    ''' Holds the club number and verification code that GetOnlineSessions copies, unchanged, into a
    ''' RetrieveOnlineSessionsRequest; the three constants give the class its COM identity.
    ''' </summary>
    Public Const ClassId As String = "968ded7f-ddfe-4f61-b2b4-46d51165fc56"
    Public Const InterfaceId As String = "1dece263-65a5-4848-a92d-95ce791cd0bc"
    Public Const EventsId As String = "dc5aecea-1e41-4926-9906-5c633dd02018"

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Neither value is checked here, so an unset one goes to the service as Nothing.
    ''' </summary>
    Public Property ClubNumber As String
    Public Property VerificationCode As String
End Class
