' Exposes a SessionOnlineDataRetrievalResult to COM through read-only properties. Success and
' ResultType pass straight through. Errors, BoardResults and Players copy the wrapped lists into
' fresh arrays on every read, wrapping each board result and player in a new ComBoardResult or
' ComPlayer. The wrapped result is fixed at construction and never replaced.
Imports System.Linq
Imports CommunicatorTypes

<ComClass(ComSessionRetrieveOnlineDataResponse.ClassId,
    ComSessionRetrieveOnlineDataResponse.InterfaceId,
    ComSessionRetrieveOnlineDataResponse.EventsId)>
Public Class ComSessionRetrieveOnlineDataResponse

    Public Const ClassId As String = "ecc49651-d7a6-4eeb-a6bf-595226e5f2da"
    Public Const InterfaceId As String = "7876d034-617b-441f-8c58-96f9c4b4dc3c"
    Public Const EventsId As String = "ae81d340-4dae-4c82-9ebe-e5f036c23e17"

    ''' <summary>
    ''' Assigned once by a constructor. The parameterless one creates a new result and the other
    ''' rejects Nothing, so this field is never Nothing.
    ''' </summary>
    Private _retrievalResult As SessionOnlineDataRetrievalResult

    Public Sub New()
        'Needed for COM registration
        _retrievalResult = New SessionOnlineDataRetrievalResult()
    End Sub
    Public Sub New(ByVal result As SessionOnlineDataRetrievalResult)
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
            ' Each read builds a new array of new wrappers, so editing the returned array does not
            ' change this response. A result with 10 board results allocates 10 wrappers on every
            ' access, so loops should read it once.
            Return _retrievalResult.BoardResults.Select(Function(br) New ComBoardResult(br)).ToArray()
        End Get
    End Property

    Public ReadOnly Property Players As ComPlayer()
        Get
            Return _retrievalResult.Players.Select(Function(player) New ComPlayer(player)).ToArray()
        End Get
    End Property

End Class
