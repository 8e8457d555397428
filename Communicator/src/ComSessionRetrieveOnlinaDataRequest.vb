''' <summary>
''' Gathers the parameters a client sends to ask for a session's online data. internalid,
''' verificationCode and clubNumber are free text, while players and boardResults are queue
''' selectors. The two selectors accept only the RESULTQUEUE constants "new", "all" or "none". Their
''' setters throw before storing anything else, so a rejected assignment leaves the previous value
''' in place. No constructor is declared, so VB supplies the public parameterless one COM creation
''' needs. Every property starts as Nothing, including the two selectors, because only their setters
''' check values.
''' </summary>
<ComClass(ComSessionRetrieveOnlinaDataRequest.ClassId,
    ComSessionRetrieveOnlinaDataRequest.InterfaceId,
    ComSessionRetrieveOnlinaDataRequest.EventsId)>
Public Class ComSessionRetrieveOnlinaDataRequest
    Public Const ClassId As String = "a0882034-cf79-4a16-9c75-e793e13b9ec1"
    Public Const InterfaceId As String = "197da155-fbad-4d33-a40e-ee921fef3ef4"
    Public Const EventsId As String = "e09bf5ba-b7b5-4cce-89c7-bf4e99757425"

    ''' <summary>
    ''' Callers must pass exactly one of these strings to players and boardResults. Any other text,
    ''' such as "new " with a trailing space, is rejected.
    ''' </summary>
    Public Const RESULTQUEUE_NEW As String = "new"
    Public Const RESULTQUEUE_ALL As String = "all"
    Public Const RESULTQUEUE_NONE As String = "none"

    Private _internalid As String
    Private _verificationCode As String
    Private _clubNumber As String
    Private _playersParamValue As String
    Private _boardResultsParamValue As String

    Public Property internalid() As String
        Get
            Return _internalid
        End Get
        Set(ByVal value As String)
            _internalid = value
        End Set
    End Property

    Public Property verificationCode() As String
        Get
            Return _verificationCode
        End Get
        Set(ByVal value As String)
            _verificationCode = value
        End Set
    End Property

    Public Property clubNumber() As String
        Get
            Return _clubNumber
        End Get
        Set(ByVal value As String)
            _clubNumber = value
        End Set
    End Property

    Public Property players() As String
        Get
            Return _playersParamValue
        End Get
        Set(ByVal value As String)
            ' Nothing fails this test too, because VB's = compares Nothing as an empty string, and
            ' that matches none of the three constants.
            If Not (value = RESULTQUEUE_ALL OrElse value = RESULTQUEUE_NEW OrElse value = RESULTQUEUE_NONE) Then
                Throw New ArgumentOutOfRangeException(String.Format("The value for the {0} property must be either {1}, {2} or {3}.", NameOf(_playersParamValue), RESULTQUEUE_ALL, RESULTQUEUE_NEW, RESULTQUEUE_NONE))
            End If
            _playersParamValue = value
        End Set
    End Property

    Public Property boardResults() As String
        Get
            Return _boardResultsParamValue
        End Get
        Set(ByVal value As String)
            ' This is the same rule as players but checked independently, so the two selectors may
            ' differ, for example players = "none" with boardResults = "new".
            If Not (value = RESULTQUEUE_ALL OrElse value = RESULTQUEUE_NEW OrElse value = RESULTQUEUE_NONE) Then
                Throw New ArgumentOutOfRangeException(String.Format("The value for the {0} property must be either {1}, {2} or {3}.", NameOf(_boardResultsParamValue), RESULTQUEUE_ALL, RESULTQUEUE_NEW, RESULTQUEUE_NONE))
            End If
            _boardResultsParamValue = value
        End Set
    End Property

End Class
