''' <summary>
''' Read-only COM view of a board results retrieval result, with the board results wrapped as COM
''' objects.
''' </summary>
<ComClass(ComSessionBoardResultsRetrievalResponse.ClassId,
    ComSessionBoardResultsRetrievalResponse.InterfaceId,
    ComSessionBoardResultsRetrievalResponse.EventsId)>
Public Class ComSessionBoardResultsRetrievalResponse

    ''' <summary>
    ''' These three identifiers go to the ComClass attribute above as the class, interface and
    ''' events identifiers, so changing any of them changes what COM clients find registered.
    ''' </summary>
    Public Const ClassId As String = "2ea9e9e8-5670-499c-8451-c61a42b67fa9"
    Public Const InterfaceId As String = "e2aab190-56b3-497a-add0-7ad86d2a7783"
    Public Const EventsId As String = "e85439a8-bc98-4428-97e7-747b11cf6f2e"

    Private _retrievalResult As SessionBoardResultsRetrievalResult

    ''' <summary>
    ''' Leaves an empty result: Success False, ResultType Nothing, and Errors and BoardResults
    ''' empty, so every property can still be read without failing.
    ''' </summary>
    Public Sub New()
        'Needed for COM registration
        _retrievalResult = New SessionBoardResultsRetrievalResult()
    End Sub

    Public Sub New(ByVal result As SessionBoardResultsRetrievalResult)
        If result Is Nothing Then Throw New ArgumentNullException(NameOf(result))
        _retrievalResult = result
    End Sub

    Public ReadOnly Property Success As Boolean
        Get
            Return _retrievalResult.Success
        End Get
    End Property

    Public ReadOnly Property ResultType As String
        Get
            Return _retrievalResult.ResultType
        End Get
    End Property

    Public ReadOnly Property Errors() As String()
        Get
            Return _retrievalResult.Errors.ToArray()
        End Get
    End Property

    Public ReadOnly Property BoardResults As ComBoardResult()
        Get
            ' Each read builds a new array of new wrappers, so changes to it never reach the
            ' wrapped list.
            Return _retrievalResult.BoardResults.Select(Function(br) New ComBoardResult(br)).ToArray()
        End Get
    End Property

End Class
