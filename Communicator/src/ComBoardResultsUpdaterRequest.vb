''' <summary>
''' Holds the values for uploading a session's board results. boardresults holds ComBoardResult
''' items for UpdateBoardResults, or ComBoardPercentage items for UpdateBoardPercentages.
''' </summary>
<ComClass(ComBoardResultsUpdaterRequest.ClassId, ComBoardResultsUpdaterRequest.InterfaceId, ComBoardResultsUpdaterRequest.EventsId)>
Public Class ComBoardResultsUpdaterRequest

    Public Const ClassId As String = "f9b339ec-a5d2-4114-9c39-4d898dc193bd"
    Public Const InterfaceId As String = "4ccb8161-c787-4cb5-a2f0-780ee3a5fc3b"
    Public Const EventsId As String = "6a136d38-bccd-48bb-bff4-366180d51315"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property internalid As String
    Public Property verificationCode As String
    Public Property clubNumber As String
    Public Property boardresults As New Collection
End Class
