' Carries a COM client's request for a session's board results: the session's internal id, club
' number and verification code, and which result queue to read. Only resultQueue is validated; the
' other properties store whatever they are given.
Imports CommunicatorTypes

<ComClass(ComSessionRetrieveBoardResultsRequest.ClassId, ComSessionRetrieveBoardResultsRequest.InterfaceId, ComSessionRetrieveBoardResultsRequest.EventsId)> _
Public Class ComSessionRetrieveBoardResultsRequest

    '' These  GUIDs provide the COM identity for this class 
    '' and its COM interfaces. 
    '' If you change them, existing clients will no longer be able to 
    '' access the class. 
    Public Const ClassId As String = "e850d967-e7f6-4aae-b846-f25082ddb749"
    Public Const InterfaceId As String = "9777f8b7-e5f8-4273-af79-02b18e303fb3"
    Public Const EventsId As String = "d6c89292-5af1-4e41-9482-8eb019e9eaf8"
    ''' <summary>
    ''' These two strings are the only values the resultQueue setter accepts.
    ''' </summary>
    Public Const RESULTQUEUE_NEW = "new"
    Public Const RESULTQUEUE_ALL = "all"

    Private _internalid As String
    Private _verificationCode As String
    Private _clubNumber As String
    Private _resultQueue As String

    Public Property internalid As String
        Get
            internalid = _internalid
        End Get
        Set(value As String)
            _internalid = value
        End Set
    End Property

    Public Property verificationCode As String
        Get
            verificationCode = _verificationCode
        End Get
        Set(value As String)
            _verificationCode = value
        End Set
    End Property

    Public Property clubNumber As String
        Get
            clubNumber = _clubNumber
        End Get
        Set(value As String)
            _clubNumber = value
        End Set
    End Property

    Public Property resultQueue As String
        Get
            resultQueue = _resultQueue
        End Get
        Set(value As String)
            ' The value is rejected unless it equals one of the two constants. For example, "new"
            ' passes, while "New" or an empty string throws under Visual Basic's default binary
            ' text comparison; Nothing compares as an empty string and is rejected too. Until a
            ' valid value is set, the getter returns Nothing.
            If value <> RESULTQUEUE_ALL And value <> RESULTQUEUE_NEW Then
                Throw New ArgumentOutOfRangeException($"The value for the {NameOf(resultQueue)} property must be either {RESULTQUEUE_ALL} or {RESULTQUEUE_NEW}.")
            End If
            _resultQueue = value
        End Set
    End Property
End Class
