' Sends session-related requests to a REST service through RestSharp and maps each outcome to a
' result object from CommunicatorTypes. Each public call builds a fresh RestClient from Endpoint,
' overwriting Client, then builds a RestRequest with a JSON body or URL parameter and a timeout
' taken from TimeOutInSeconds. It runs the request synchronously and returns the deserialized Data
' when RestSharp reports Completed. Otherwise it returns a result with Success False and the
' transport error message, or Nothing if an exception is raised inside the Try. Endpoint must
' therefore be set before any call, and setLogLevel changes NLog rules at run time for all
' loggers.
Imports CommunicatorTypes
Imports NLog
Imports NLog.Config
Imports RestSharp
Imports System.Text.RegularExpressions

Public Class RestClientWrapper

    ''' <summary>
    ''' One shared NLog logger for every instance, named after this class by GetCurrentClassLogger.
    ''' </summary>
    Private Shared Logger As Logger = LogManager.GetCurrentClassLogger()

    ''' <summary>
    ''' Holds only the client built by the most recent call; every request method replaces it before
    ''' use.
    ''' </summary>
    Private _client As RestClient
    Private _endpoint As String

    ''' <summary>
    ''' Base URL of the service; every resource string below, such as "session/alive", is relative
    ''' to it.
    ''' </summary>
    Public Property Endpoint() As String
        Get
            Return _endpoint
        End Get
        Set(ByVal value As String)
            _endpoint = value
            RestClientWrapper.Logger.Debug("RCW:  Endpoint: " + value)
        End Set
    End Property
    ''' <summary>
    ''' A client assigned here from outside is discarded by the next request method, which always
    ''' builds a new one from Endpoint.
    ''' </summary>
    Public Property Client() As RestSharp.RestClient
        Get
            Return _client
        End Get
        Set(ByVal value As RestClient)
            _client = value
        End Set
    End Property

    ''' <summary>
    ''' Timeout in seconds, converted to milliseconds per request (30 becomes 30000). It starts at 0
    ''' unless set. A value above 2147483 overflows the Integer multiplication; that exception is
    ''' caught and the call returns Nothing.
    ''' </summary>
    Private _timeOutInSeconds As Integer
    Public Property TimeOutInSeconds() As Integer
        Get
            Return _timeOutInSeconds
        End Get
        Set(ByVal value As Integer)
            _timeOutInSeconds = value
        End Set
    End Property


    '''<summary>Create a RestClientWrapper</summary>
    Public Sub New()

    End Sub

    Public Function IsSessionAlive(ByVal ISAReq As IsSessionAliveRequest) As IsSessionAliveResult
        Dim request As New RestRequest
        Dim response As IRestResponse(Of IsSessionAliveResult)
        Dim ISAResult As IsSessionAliveResult
        ' Rebuilt on every call so that a changed Endpoint takes effect immediately.
        Client = New RestClient(Endpoint)
        logger.Debug("RCW:  IsSessionAlive: ")

        Try
            request.Method = RestSharp.Method.POST
            request.Resource = "session/alive"
            ' RequestFormat is set before AddBody because RestSharp's AddBody picks its serializer
            ' from RequestFormat, so ISAReq is sent as JSON.
            request.RequestFormat = DataFormat.Json
            request.AddBody(ISAReq)
            request.Timeout = TimeOutInSeconds * 1000

            response = Client.Execute(Of IsSessionAliveResult)(request)
            ' Completed only means a response arrived, whatever its HTTP status. Timeouts and
            ' connection failures give other statuses and take the Else branch.
            If response.ResponseStatus = RestSharp.ResponseStatus.Completed Then
                logger.Debug("RCW:  Yes, session is alive!")
                Return response.Data
            Else
                logger.Debug("RCW:  No, session is NOT alive!")
                ' Callers can tell three outcomes apart: server data, a Success False result
                ' carrying the single transport error message, or Nothing after an exception.
                ISAResult = New IsSessionAliveResult() With {.Success = False, .Errors = New List(Of String)(New String() {response.ErrorMessage})}
                Return ISAResult
            End If
        Catch ex As Exception
            logger.Error(ex.Message)
            Return Nothing
        End Try
    End Function

    Public Function CreateSession(ByVal sCReq As SessionCreatorRequest) As SessionCreatorResult
        Dim request As New RestRequest
        Dim response As IRestResponse(Of SessionCreatorResult)
        Dim sCResult As SessionCreatorResult
        Client = New RestClient(Endpoint)
        ' These lines run before the Try, so a Nothing request raises NullReferenceException to
        ' the caller instead of returning Nothing.
        logger.Debug("RCW:  Creating Session: " + sCReq.internalid)
        logger.Debug("RCW:  Creating Session: " + sCReq.name)

        Try
            request.Method = RestSharp.Method.POST
            request.Resource = "session/create"
            request.RequestFormat = DataFormat.Json
            request.AddBody(sCReq)
            request.Timeout = TimeOutInSeconds * 1000
            ' Parameters(0) is the body parameter just added by AddBody, so this logs the outgoing
            ' payload.
            logger.Debug(request.Parameters(0).ToString())

            response = Client.Execute(Of SessionCreatorResult)(request)
            If response.ResponseStatus = RestSharp.ResponseStatus.Completed Then
                Return response.Data
            Else
                sCResult = New SessionCreatorResult() With {.Success = False, .Errors = New List(Of String)(New String() {response.ErrorMessage})}
                Return sCResult
            End If
        Catch ex As Exception
            logger.Error(ex.Message)
            Return Nothing
        End Try
    End Function

    Public Function FinishSession(ByVal sFReq As SessionFinisherRequest) As SessionFinisherResult
        Dim request As New RestRequest
        Dim response As IRestResponse(Of SessionFinisherResult)
        Dim sFResult As SessionFinisherResult
        Client = New RestClient(Endpoint)
        ' Like the other calls, this dereferences the request outside the Try, so a Nothing
        ' argument is not caught here.
        logger.Debug("RCW:  Finish Session " + sFReq.internalid)

        Try
            request.Method = RestSharp.Method.POST
            request.Resource = "session/finish"
            request.RequestFormat = DataFormat.Json
            request.AddBody(sFReq)
            request.Timeout = TimeOutInSeconds * 1000
            logger.Debug(request.Parameters(0).ToString())

            response = Client.Execute(Of SessionFinisherResult)(request)
            If response.ResponseStatus = RestSharp.ResponseStatus.Completed Then
                Return response.Data
            Else
                sFResult = New SessionFinisherResult() With {.Success = False, .Errors = New List(Of String)(New String() {response.ErrorMessage})}
                Return sFResult
            End If
        Catch ex As Exception
            logger.Error(ex.Message)
            Return Nothing
        End Try
    End Function

    Public Function InitializeSession(ByVal sIReq As SessionInitializerRequest) As SessionInitializerResult
        Dim request As New RestRequest
        Dim response As IRestResponse(Of SessionInitializerResult)
        Dim sIResult As SessionInitializerResult
        Client = New RestClient(Endpoint)
        ' The step-by-step Debug lines below show how far request building got before any
        ' exception logged in the Catch.
        logger.Debug("RCW:  Initializing Session: " + sIReq.internalid)

        Try
            logger.Debug("RCW:  Initializing Session: Method")
            request.Method = RestSharp.Method.POST
            logger.Debug("RCW:  Initializing Session: Resource")
            request.Resource = "session/initialize"
            logger.Debug("RCW:  Initializing Session: RequestFormat")
            request.RequestFormat = DataFormat.Json
            logger.Debug("RCW:  Initializing Session: Add body")
            request.AddBody(sIReq)
            logger.Debug("RCW:  Initializing Session: Timeout")
            request.Timeout = TimeOutInSeconds * 1000
            logger.Debug("RCW:  Initializing Session: Logger")
            logger.Debug(request.Parameters(0).ToString())
            logger.Debug("RCW:  Initializing Session: Execute")
            response = Client.Execute(Of SessionInitializerResult)(request)
            If response.ResponseStatus = RestSharp.ResponseStatus.Completed Then
                Return response.Data
            Else
                sIResult = New SessionInitializerResult() With {.Success = False, .Errors = New List(Of String)(New String() {response.ErrorMessage})}
                Return sIResult
            End If
        Catch ex As Exception
            logger.Error(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The request is passed ByRef but is only read, never reassigned.
    ''' </summary>
    Public Function RetrieveSession(ByRef sRReq As SessionRetrievalRequest) As SessionRetrievalResult
        Dim request As New RestRequest
        Dim response As IRestResponse(Of SessionRetrievalResult)
        Dim sRResult As SessionRetrievalResult
        Client = New RestClient(Endpoint)
        logger.Debug("RCW:  Retrieve Session: " + sRReq.internalid)

        Try
            request.Method = RestSharp.Method.GET
            request.Resource = "session/{sessionid}"
            request.RequestFormat = DataFormat.Json
            ' The UrlSegment parameter replaces {sessionid} in the resource; an internalid of
            ' "abc" yields GET session/abc with no body.
            request.AddParameter("sessionid", sRReq.internalid, ParameterType.UrlSegment)
            request.Timeout = TimeOutInSeconds * 1000
            ' Here Parameters(0) is the sessionid segment, so the log shows the id being fetched.
            logger.Debug(request.Parameters(0).ToString())

            response = Client.Execute(Of SessionRetrievalResult)(request)
            If response.ResponseStatus = RestSharp.ResponseStatus.Completed Then
                Return response.Data
            Else
                sRResult = New SessionRetrievalResult() With {.Success = False, .Errors = New List(Of String)(New String() {response.ErrorMessage})}
                Return sRResult
            End If
        Catch ex As Exception
            logger.Error(ex.Message)
            Return Nothing
        End Try
    End Function

    Public Function UpdateBoardResults(ByRef bRUReq As BoardResultsUpdaterRequest) As BoardResultsUpdaterResult
        Dim request As New RestRequest
        Dim response As IRestResponse(Of BoardResultsUpdaterResult)
        Dim bRUResult As BoardResultsUpdaterResult
        Client = New RestClient(Endpoint)
        logger.Debug("RCW:  Update Board Results: " + bRUReq.internalid)
        ' Reading boardresults.Count happens outside the Try, so a Nothing list throws to the
        ' caller.
        logger.Debug("RCW:  Update Board Results: " & bRUReq.boardresults.Count)

        Try
            request.Method = RestSharp.Method.POST
            request.Resource = "session/updateboardresults"
            request.RequestFormat = DataFormat.Json
            request.AddBody(bRUReq)
            request.Timeout = TimeOutInSeconds * 1000
            logger.Debug(request.Parameters(0).ToString())

            response = Client.Execute(Of BoardResultsUpdaterResult)(request)
            If response.ResponseStatus = RestSharp.ResponseStatus.Completed Then
                ' Logs the deserialized server reply before returning it; the other update calls
                ' do not log their replies.
                logger.Debug(Of BoardResultsUpdaterResult)(response.Data)
                Return response.Data
            Else
                bRUResult = New BoardResultsUpdaterResult() With {.Success = False, .Errors = New List(Of String)(New String() {response.ErrorMessage})}
                Return bRUResult
            End If
        Catch ex As Exception
            logger.Error(ex.Message)
            Return Nothing
        End Try
    End Function


    Public Function UpdateSessionRankings(ByRef sRUReq As SessionRankingsUpdaterRequest) As SessionRankingsUpdaterResult
        Dim request As New RestRequest
        Dim response As IRestResponse(Of SessionRankingsUpdaterResult)
        Dim sRUResult As SessionRankingsUpdaterResult
        Client = New RestClient(Endpoint)
        logger.Debug("RCW:  Update Session Rankings: " + sRUReq.internalid)
        ' As above, a Nothing rankings list raises outside the Try.
        logger.Debug("RCW:  Update Session Rankings: " & sRUReq.rankings.Count)

        Try
            request.Method = RestSharp.Method.POST
            request.Resource = "session/updaterankings"
            request.RequestFormat = DataFormat.Json
            request.AddBody(sRUReq)
            request.Timeout = TimeOutInSeconds * 1000
            logger.Debug(request.Parameters(0).ToString())

            response = Client.Execute(Of SessionRankingsUpdaterResult)(request)
            If response.ResponseStatus = RestSharp.ResponseStatus.Completed Then
                Return response.Data
            Else
                sRUResult = New SessionRankingsUpdaterResult() With {.Success = False, .Errors = New List(Of String)(New String() {response.ErrorMessage})}
                Return sRUResult
            End If
        Catch ex As Exception
            logger.Error(ex.Message)
            Return Nothing
        End Try
    End Function

    Public Function UpdateTdCalls(ByRef tCUReq As TdCallRequest) As TdCallResult
        Dim request As New RestRequest
        Dim response As IRestResponse(Of TdCallResult)
        Dim tCUResult As TdCallResult
        Client = New RestClient(Endpoint)
        logger.Debug("RCW:  Update Td Calls: " + tCUReq.internalid)
        ' A Nothing tdCalls list raises here, before any request is built.
        logger.Debug("RCW:  Update Td Calls: " & tCUReq.tdCalls.Count)

        Try
            request.Method = RestSharp.Method.POST
            ' Same POST-with-JSON-body pattern as the other update calls, sent to the
            ' session/tdcalls resource.
            request.Resource = "session/tdcalls"
            request.RequestFormat = DataFormat.Json
            request.AddBody(tCUReq)
            request.Timeout = TimeOutInSeconds * 1000
            logger.Debug(request.Parameters(0).ToString())

            response = Client.Execute(Of TdCallResult)(request)
            If response.ResponseStatus = RestSharp.ResponseStatus.Completed Then
                Return response.Data
            Else
                tCUResult = New TdCallResult() With {.Success = False, .Errors = New List(Of String)(New String() {response.ErrorMessage})}
                Return tCUResult
            End If
        Catch ex As Exception
            logger.Error(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Only adds the given level to matching rules and never removes levels already enabled, so
    ''' repeated calls can only widen what is logged.
    ''' </summary>
    Public  Sub setLogLevel(ByVal logLevel As LogLevel, regex As String)
        Dim loggingRules = LogManager.Configuration.LoggingRules
        Dim regexObject = New Regex(regex)
        ' A rule is chosen by its first target's name only. IsMatch finds the pattern anywhere in
        ' the name, so "file" also matches "logfile" unless anchored with ^ and $.
        For Each rule As LoggingRule In (From x As LoggingRule In loggingRules Where regexObject.IsMatch(x.Targets(0).Name))
            ' The check skips rules that already log at this level.
            If (Not rule.IsLoggingEnabledForLevel(logLevel)) Then
                rule.EnableLoggingForLevel(logLevel)
            End If
        Next
        ' Already-created loggers, including the shared one above, keep their old rule snapshot
        ' until this reconfiguration is done.
        LogManager.ReconfigExistingLoggers()
        Logger.Log(NLog.LogLevel.Debug, "RCW:  Just changed NLog LogLevel in RestClientWrapper")
    End Sub

    ''' <summary>
    ''' Calls the session/slowresponse resource with GET, asking for an answer after responseTime
    ''' seconds, with the same timeout and error handling as the other calls.
    ''' </summary>
    Public Function SlowResponse(ByVal responseTime As Single) As SlowResponseResult
        Dim request As New RestRequest
        Dim response As IRestResponse(Of SlowResponseResult)
        Dim sRResult As SlowResponseResult
        Client = New RestClient(Endpoint)
        logger.Debug("RCW:  SlowResponse with " + responseTime.ToString + " secs.")

        Try
            request.Method = RestSharp.Method.GET
            request.Resource = "session/slowresponse"
            request.RequestFormat = DataFormat.Json
            ' InvariantCulture keeps the decimal point, so 1.5 is sent as "1.5" and not "1,5"
            ' under a comma-decimal culture. With no parameter type given, RestSharp adds it to
            ' the query string of this GET.
            request.AddParameter("responseTime", responseTime.ToString(Globalization.CultureInfo.InvariantCulture))
            ' If the server waits responseTime before answering, a responseTime of 8 with
            ' TimeOutInSeconds of 5 ends in a timeout and a Success False result rather than data.
            request.Timeout = TimeOutInSeconds * 1000

            response = Client.Execute(Of SlowResponseResult)(request)
            If response.ResponseStatus = RestSharp.ResponseStatus.Completed Then
                Return response.Data
            Else
                sRResult = New SlowResponseResult() With {.Success = False, .Errors = New List(Of String)(New String() {response.ErrorMessage})}
                Return sRResult
            End If
        Catch ex As Exception
            logger.Error(ex.Message)
            Return Nothing
        End Try
    End Function

End Class
