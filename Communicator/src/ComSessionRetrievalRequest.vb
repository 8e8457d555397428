''' <summary>
''' A COM-visible holder of four string properties; the fixed GUIDs below keep its class, interface
''' and event identities stable for COM clients.
''' </summary>
<ComClass(ComSessionRetrievalRequest.ClassId, ComSessionRetrievalRequest.InterfaceId, ComSessionRetrievalRequest.EventsId)>
Public Class ComSessionRetrievalRequest

    Public Const ClassId As String = "cde9abb4-3b44-4ffa-aebe-3edabbcf4697"
    Public Const InterfaceId As String = "3ac50a41-f35f-4523-a728-248b8ac121fa"
    Public Const EventsId As String = "28c5e5ab-d629-47b7-97d3-64f1194a99b3"

    ''' <summary>
    ''' COM clients can only create the class through this public parameterless constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Property internalid As String

    Public Property verificationCode As String

    Public Property clubNumber As String

    Public Property name As String


End Class
