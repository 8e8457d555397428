''' <summary>
''' Session request that chooses how much of each data kind to retrieve: players and boardResults
''' accept only all, new or none, and their setters reject every other string.
''' </summary>
Public Class SessionOnlineDataRetrievalRequest
    Inherits SessionCommunicationRequest
    Public Const ParamValue_All As String = "all"
    Public Const ParamValue_New As String = "new"
    Public Const ParamValue_None As String = "none"

    ''' <summary>
    ''' Parameter names that match the two restricted properties below.
    ''' </summary>
    Public Const ParamPlayers As String = "players"
    Public Const ParamBoardResults As String = "boardResults"

    Public Property verificationCode as String
    Public Property clubNumber as String

    Public Property boardResults As String
        Get
            Return _boardResultsParamValue
        End Get
        Set(value As String)
            ' Any value outside the three constants throws ArgumentOutOfRangeException before the
            ' assignment, so the previous value is kept; for example "new" is stored, while
            ' "latest" throws.
            If value <> ParamValue_All AndAlso value <> ParamValue_New AndAlso value <> ParamValue_None Then
                Throw New ArgumentOutOfRangeException(String.Format("Value must be either {0}, {1} or {2}", ParamValue_All, ParamValue_New, ParamValue_None))
            End If
            _boardResultsParamValue = value
        End Set
    End Property

    Public Property players As String
        Get
            Return _playersParamValue
        End Get
        Set(value As String)
            ' Same three-value check as boardResults, applied independently.
            If value <> ParamValue_All AndAlso value <> ParamValue_New AndAlso value <> ParamValue_None Then
                Throw New ArgumentOutOfRangeException(String.Format("Value must be either {0}, {1} or {2}", ParamValue_All, ParamValue_New, ParamValue_None))
            End If
            _playersParamValue = value
        End Set
    End Property

    ''' <summary>
    ''' Both backing fields stay Nothing until a setter accepts a value.
    ''' </summary>
    Private _playersParamValue As String
    Private _boardResultsParamValue As String
End Class
