''' <summary>
''' Identifies the session to finish by internal id, with the club number and verification code that
''' go with it; the properties store and return their fields without checks. Unlike the other
''' request classes, its property names start with a capital letter.
''' </summary>
<ComClass(ComSessionFinisherRequest.ClassId, ComSessionFinisherRequest.InterfaceId, ComSessionFinisherRequest.EventsId)>
Public Class ComSessionFinisherRequest

    Public Const ClassId As String = "e57f416a-94c4-4960-8bb3-e76d5af56550"
    Public Const InterfaceId As String = "56b7673a-b6d0-4827-ad22-844f1cc4173d"
    Public Const EventsId As String = "a97d38f4-6854-4fa0-b558-6b727420d6bd"

    Private _internalid As String
    Private _verificationCode As String
    Private _clubNumber As String

    Public Property Internalid As String
        Get
            Internalid = _internalid
        End Get
        Set(value As String)
            _internalid = value
        End Set
    End Property

    Public Property VerificationCode As String
        Get
            VerificationCode = _verificationCode
        End Get
        Set(value As String)
            _verificationCode = value
        End Set
    End Property

    Public Property ClubNumber As String
        Get
            ClubNumber = _clubNumber
        End Get
        Set(value As String)
            _clubNumber = value
        End Set
    End Property
End Class
