''' <summary>
''' Links an online event to a session. Each section added carries its round duration.
''' </summary>
<ComClass(ComInitializeOnlineSessionRequest.ClassId, ComInitializeOnlineSessionRequest.InterfaceId, ComInitializeOnlineSessionRequest.EventsId)>
Public Class ComInitializeOnlineSessionRequest

    ''' <summary>
    ''' Holds what InitializeOnlineSession sends in one SessionInitializeOnlineEventRequest: the
    ''' club, session and event identifiers, plus sections added through AddSection before that
    ''' call.
    ''' </summary>
    Public Const ClassId As String = "faae518a-daf3-448c-80c9-c8a23eca626d"
    Public Const InterfaceId As String = "e9ea6896-8c9e-496d-baa7-55b07d739ba4"
    Public Const EventsId As String = "e2024864-6c91-4372-9274-2c47fb482c4e"

    ''' <summary>
    ''' Starts empty, so without AddSection calls an empty sections list is sent.
    ''' </summary>
    Private _sections As New List(Of SessionInitializeOnlineEventRequest.Section)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property ClubNumber As String
    Public Property InternalId As String
    Public Property OnlineEventGuid As String
    Public Property VerificationCode As String

    ''' <summary>
    ''' Nothing rejects duplicates, so adding section 2 twice sends two entries.
    ''' </summary>
    Public Sub AddSection(sectionNumber As Integer, roundDuration As Integer)
        _sections.Add(New SessionInitializeOnlineEventRequest.Section With {
            .sectionNumber = sectionNumber,
            .roundDuration = roundDuration
        })
    End Sub

    ''' <summary>
    ''' Hands out the live list, so changes through it alter what is sent.
    ''' </summary>
    Public Function GetSections() As List(Of SessionInitializeOnlineEventRequest.Section)
        Return _sections
    End Function
End Class
