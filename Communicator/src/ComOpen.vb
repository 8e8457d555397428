''' <summary>
''' Two COM-visible classes hold only string properties, one describing a section and one describing
''' a call tied to a section, round, table and time, with no validation or logic.
''' </summary>
<ComClass(ComSection.ClassId, ComSection.InterfaceId, ComSection.EventsId)> _
Public Class ComSection

    ''' <summary>
    ''' These three GUIDs fix the COM class, interface and events identities, so changing one breaks
    ''' clients built against the old value.
    ''' </summary>
    Public Const ClassId As String = "df2af0ca-a105-41b7-a28a-4baaac5bfc60"
    Public Const InterfaceId As String = "b0f395c6-b794-40ce-b9c6-0572b4b3adb2"
    Public Const EventsId As String = "4633d069-ef13-4f2a-8d7a-f30e7526b36a"

    ''' <summary>
    ''' COM clients can only create a class that has a public parameterless constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Property sectionNumber As String
    Public Property sectionLetter As String
    Public Property scoringGroup As String
    Public Property winners As String
    Public Property scoringMethodID As String
End Class


<ComClass(ComTdCall.ClassId, ComTdCall.InterfaceId, ComTdCall.EventsId)> _
Public Class ComTdCall

    ''' <summary>
    ''' These GUIDs must stay distinct from ComSection's.
    ''' </summary>
    Public Const ClassId As String = "3a04c5a1-e00b-4007-a811-5630416a5e01"
    Public Const InterfaceId As String = "192a6300-3f11-46b8-9c33-a731ca807cdc"
    Public Const EventsId As String = "22642ae2-c0c4-4c41-a622-82e038def3a7"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property sectionNumber As String
    Public Property round As String
    Public Property table As String
    Public Property time As String
End Class
