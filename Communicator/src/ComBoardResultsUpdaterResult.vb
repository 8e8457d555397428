''' <summary>
''' Read-only COM view over a BoardResultsUpdaterResult.
''' </summary>
<ComClass(ComBoardResultsUpdaterResult.ClassId, ComBoardResultsUpdaterResult.InterfaceId, ComBoardResultsUpdaterResult.EventsId)>
Public Class ComBoardResultsUpdaterResult

    '' These  GUIDs provide the COM identity for this class 
    '' and its COM interfaces. 
    '' If you change them, existing clients will no longer be able to 
    '' access the class. 
    Public Const ClassId As String = "aaa0ae75-a44d-4834-9d5b-668d3be1dac4"
    Public Const InterfaceId As String = "a1437276-e6b0-48bf-8bb0-0fbda3dadd3d"
    Public Const EventsId As String = "d4970f13-73c7-4990-a9d2-d5b84ce17408"

    Private _updaterResult As BoardResultsUpdaterResult

    Public Sub New()
        MyBase.New()
        _updaterResult = New BoardResultsUpdaterResult()
    End Sub

    Public Sub New(result As BoardResultsUpdaterResult)
        _updaterResult = result
    End Sub

    ''' <summary>
    ''' Writes are ignored, so Success always reports the wrapped result.
    ''' </summary>
    Public Property Success As Boolean
        Get
            Success = _updaterResult.Success
        End Get
        Set(value As Boolean)
            ' intentionally left empty.
        End Set
    End Property

    ''' <summary>
    ''' Reads return a copied array. A write replaces the whole list.
    ''' </summary>
    Public Property Errors As String()
        Get
            Errors = _updaterResult.Errors.ToArray()
        End Get
        Set(value As String())
            _updaterResult.Errors = value.ToList()
        End Set
    End Property

End Class
