' Wraps a JSON-over-HTTP session API. Each public async method pairs one request type with a
' resource path and hands it to PostAsync or GetAsync. Those two build the URL from Endpoint,
' apply TimeOutInSeconds and serialize with Newtonsoft.Json. They turn any non-200 status or
' exception into a result with Success False and an Errors list. POST bodies longer than
' CompressionThreshold are gzipped. AllowContentTypeHeaderOnGetCalls changes process-wide
' HttpClient header rules, and setLogLevel changes NLog rules at run time.
Imports CommunicatorTypes
Imports NLog
Imports NLog.Config
Imports System.IO
Imports System.Net.Http
Imports System.Reflection
Imports System.Text
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.IO.Compression
Imports System.Text.Encoding


Public Class ApiClient
    Private Shared Logger As NLog.Logger = LogManager.GetCurrentClassLogger()
    Public Const TestEndpoint As String = "https://api-test.example"
    Public Const SessionCreate = "session/create"
    Public Const SessionInitialize = "session/initialize"
    Public Const SessionAlive = "session/alive"
    Public Const SessionFinish = "session/finish"
    Public Const SessionUpdateRankings = "session/updaterankings"
    Public Const SessionUpdateBoardResults = "session/updateboardresults"
    Public Const SessionTDCalls = "session/tdcalls"
    Public Const SessionSlowResponse = "session/slowresponse"
    Public Const SessionRetrieveOnlineEvents = "session/retrieveonlineevents"
    Public Const SessionRetrieveBoardResults = "session/retrieveboardresults"
    Public Const SessionInitializeOnlineEvent = "session/initializeonlineevent"
    Public Const SessionRetrieveOnlineData = "session/retrieveonlinedata"

    ''' <summary>
    ''' Compared with the serialized JSON's length in characters, not bytes. With the default 1024,
    ''' a 1025-character body is gzipped and a 1024-character one is sent as plain text.
    ''' </summary>
    Public CompressionThreshold As Integer = 1024
    Private _Endpoint As String
    ''' <summary>
    ''' Zero means unset; the TimeOutInSeconds getter then reports 2 seconds.
    ''' </summary>
    Private _timeOutInSeconds As Integer

    ''' <summary>
    ''' Uses reflection to remove Content-Encoding and Content-Length from the private static set of
    ''' header names that HttpRequestHeaders rejects. The set is static, so every HttpClient in the
    ''' process is affected from then on. It first looks up the field name "invalidHeaders", then
    ''' "s_invalidHeaders". If neither exists, it silently does nothing.
    ''' </summary>
    Public Shared Sub AllowContentTypeHeaderOnGetCalls()
        ' In net48 and lower the content-type header is considered invalid for empty content or GET requests
        ' starting with net5 the content-type header and content-length header are considered invalid for GET requests or requests without content only
        ' https://github.com/dotnet/runtime/blob/e121444e03f08b1d3578ed02c13e2feedd6cd9ba/src/libraries/System.Net.Http/src/System/Net/Http/Headers/HttpRequestHeaders.cs#L311
        Dim field As FieldInfo = GetType(Headers.HttpRequestHeaders).GetField("invalidHeaders", BindingFlags.Static Or BindingFlags.NonPublic)
        If field Is Nothing Then
            ' will be renamed to s_invalidHeaders In net7
            ' https://github.com/dotnet/runtime/blob/main/src/libraries/System.Net.Http/src/System/Net/Http/Headers/HttpRequestHeaders.cs#L324
            field = GetType(Headers.HttpRequestHeaders).GetField("s_invalidHeaders", BindingFlags.Static Or BindingFlags.NonPublic)
        End If
        If field IsNot Nothing Then
            ' The cast throws if the runtime stores this field as something other than a
            ' HashSet(Of String). Remove on a name that is already absent just returns False.
            Dim invalidHeaders As HashSet(Of String) = CType(field.GetValue(Nothing), HashSet(Of String))
            invalidHeaders.Remove("Content-Encoding")
            invalidHeaders.Remove("Content-Length")
        End If
    End Sub

    Public ReadOnly Property Endpoint As String
        Get
            Return _Endpoint
        End Get
    End Property
    Public Property TimeOutInSeconds As Integer
        Get
            ' A negative value passes through, and the Timeout setter in PostAsync or GetAsync
            ' then throws. That happens inside their Try, so the call returns a failed result
            ' instead of sending anything.
            Return If(_timeOutInSeconds <> 0, _timeOutInSeconds, 2)
        End Get
        Set(value As Integer)
            _timeOutInSeconds = value
        End Set
    End Property
    Public Sub New(endpoint As String)
        _Endpoint = endpoint
    End Sub

    ''' <summary>
    ''' Only adds the given level, and only to rules whose first target's name matches the pattern;
    ''' other levels stay as they were. A rule with no targets makes Targets(0) throw.
    ''' ReconfigExistingLoggers is needed so loggers already created, such as the shared Logger,
    ''' pick up the change.
    ''' </summary>
    Public Sub setLogLevel(logLevel As LogLevel, regex As String)
        Dim rules As IList(Of NLog.Config.LoggingRule) = LogManager.Configuration.LoggingRules
        Dim reg = New Regex(regex)
        For Each rule As NLog.Config.LoggingRule In rules.Where(Function(x) reg.IsMatch(x.Targets(0).Name))
            If Not rule.IsLoggingEnabledForLevel(logLevel) Then
                rule.EnableLoggingForLevel(logLevel)
            End If
        Next
        LogManager.ReconfigExistingLoggers()
        Logger.Log(LogLevel.Debug, "RCW:  Just changed NLog LogLevel in RestClientWrapper")
    End Sub


    ''' <summary>
    ''' The Using block disposes the GZipStream before ToArray, which writes the final gzip block
    ''' and trailer. Reading the MemoryStream inside the block would return truncated data. ToArray
    ''' still works on the closed MemoryStream.
    ''' </summary>
    Private Function GetGZipCompressedString(input As String) As Byte()
        Dim memoryStream As New MemoryStream()
        Dim inputAsByteArray As Byte() = UTF8.GetBytes(input)
        Using gzipStream As GZipStream = New GZipStream(memoryStream, CompressionMode.Compress)
            gzipStream.Write(inputAsByteArray, 0, inputAsByteArray.Length)
        End Using
        Return memoryStream.ToArray()
    End Function

    Private Function CompressAsString(data As String) As String
        Dim fileBytes = UTF8.GetBytes(data)

        Using mstream = New MemoryStream()
            Using zip = New GZipStream(mstream, CompressionMode.Compress)
                zip.Write(fileBytes, 0, fileBytes.Length)
            End Using
            Return UTF8.GetString(mstream.ToArray())

        End Using
    End Function

    Public Async Function IsSessionAliveAsync(ISAReq As IsSessionAliveRequest) As Task(Of IsSessionAliveResult)
        Try
            ' PostAsync already turns HTTP and JSON errors into Success False, so "not alive" is
            ' logged both for a server-side refusal and for a transport failure.
            Dim result As IsSessionAliveResult = Await PostAsync(Of IsSessionAliveRequest, IsSessionAliveResult)(ISAReq, SessionAlive)
            If result.Success Then
                Logger.Debug("RCW:  Yes, session is alive!")
            Else
                Logger.Debug("RCW:  No, session is NOT alive!")
            End If
            Return result
        Catch ex As Exception
            Logger.Error(ex.Message)
            Return New IsSessionAliveResult() With {
                .Success = False,
                .Errors = New List(Of String) From {ex.Message}
                }
        End Try
    End Function

    Public Async Function CreateSessionAsync(sCReq As SessionCreatorRequest) As Task(Of SessionCreatorResult)
        Try
            ' Logs before posting, so the name and id appear even if the request then fails.
            Logger.Debug($"Create session '{sCReq.name}', id:{sCReq.internalid}")
            Return Await PostAsync(Of SessionCreatorRequest, SessionCreatorResult)(sCReq, SessionCreate)
        Catch ex As Exception
            Logger.Error(ex.Message)
            Return New SessionCreatorResult() With {
                .Success = False,
                .Errors = New List(Of String) From {ex.Message}
                }
        End Try
    End Function
    Public Async Function FinishSessionAsync(sFReq As SessionFinisherRequest) As Task(Of SessionFinisherResult)
        ' Has no own Try; any failure inside PostAsync is already converted to a failed result
        ' there.
        Return Await PostAsync(Of SessionFinisherRequest, SessionFinisherResult)(sFReq, SessionFinish)
    End Function

    Public Async Function InitializeSessionAsync(sIReq As SessionInitializerRequest) As Task(Of SessionInitializerResult)
        Try
            Return Await PostAsync(Of SessionInitializerRequest, SessionInitializerResult)(sIReq, SessionInitialize)
        Catch ex As Exception
            Logger.Error(ex.Message)
            Return New SessionInitializerResult() With {
                .Success = False,
                .Errors = New List(Of String) From {ex.Message}
            }
        End Try
    End Function
    Public Async Function RetrieveSessionAsync(sRReq As SessionRetrievalRequest) As Task(Of SessionRetrievalResult)
       ' GET on "session/" plus internalid, inserted into the path without escaping.
       Return Await GetAsync(Of SessionRetrievalResult)($"session/{sRReq.internalid}")
    End Function
    Public Async Function UpdateBoardResultsAsync(bRUReq As BoardResultsUpdaterRequest) As Task(Of BoardResultsUpdaterResult)
        ' Reading Count throws before any request if boardresults is Nothing, and that exception
        ' reaches the caller because no Try surrounds it.
        Logger.Debug("RCW:  Update Board Results: " & bRUReq.boardresults.Count)
        Return Await PostAsync(Of BoardResultsUpdaterRequest, BoardResultsUpdaterResult)(bRUReq, SessionUpdateBoardResults)
    End Function

    Public Async Function UpdateSessionRankingsAsync(sRUReq As SessionRankingsUpdaterRequest) As Task(Of SessionRankingsUpdaterResult)
        ' Like UpdateBoardResultsAsync, a Nothing rankings list throws here, outside any Try.
        Logger.Debug("RCW:  Update Session Rankings: " & sRUReq.rankings.Count)
        Return Await PostAsync(Of SessionRankingsUpdaterRequest, SessionRankingsUpdaterResult)(sRUReq, SessionUpdateRankings)
    End Function

    Public Async Function UpdateTdCallsAsync(tCUReq As TdCallRequest) As Task(Of TdCallResult)
        ' A Nothing tdCalls list throws here, before PostAsync is reached.
        Logger.Debug("RCW:  Update Td Calls: " & tCUReq.tdCalls.Count)
        Return Await PostAsync(Of TdCallRequest, TdCallResult)(tCUReq, SessionTDCalls)
    End Function
    Public Async Function SlowResponseAsync(responseTime As Single) As Task(Of SlowResponseResult)
        ' Invariant culture keeps a dot as the decimal separator; for example, 1.5 is sent as
        ' "responseTime=1.5" whatever the machine's culture.
        Return Await GetAsync(Of SlowResponseResult)($"{SessionSlowResponse}?responseTime={responseTime.ToString(Globalization.CultureInfo.InvariantCulture)}")
    End Function
    Public Async Function GetOnlineSessionsAsync(request As RetrieveOnlineSessionsRequest
    ) As Task(Of RetrieveOnlineSessionsResult)
        Return Await PostAsync(Of RetrieveOnlineSessionsRequest, RetrieveOnlineSessionsResult)(request, SessionRetrieveOnlineEvents
                                  )
    End Function
    Public Async Function GetOnlineBoardResultsAsync(request As SessionBoardResultsRetrievalRequest
    ) As Task(Of SessionBoardResultsRetrievalResult)
        ' The anonymous object limits sessionDTO to these three fields. ParseQueryString("")
        ' yields a collection whose ToString URL-encodes, so the JSON becomes
        ' "sessionDTO=%7b%22internalid%22..." followed by "&resultQueue=...".
        Dim brrRequest = New With {.internalid = request.internalid, .clubNumber = request.clubNumber, .verificationCode = request.verificationCode}
        Dim dict = HttpUtility.ParseQueryString("")
        dict("sessionDTO") = JsonConvert.SerializeObject(brrRequest)
        dict("resultQueue") = request.resultQueue
        Dim queryString = dict.ToString()
        Return Await GetAsync(Of SessionBoardResultsRetrievalResult)($"{SessionRetrieveBoardResults}?{queryString}")
    End Function
    Public Async Function RetrieveOnlineDataAsync(request As SessionOnlineDataRetrievalRequest) As Task(Of SessionOnlineDataRetrievalResult)
        ' Same query-string scheme as GetOnlineBoardResultsAsync, with players and boardResults
        ' added as separate parameters.
        Dim retOnlineData = New With {.internalid = request.internalid, .clubNumber = request.clubNumber, .verificationCode = request.verificationCode}
        Dim dict = HttpUtility.ParseQueryString("")
        dict("sessionDTO") = JsonConvert.SerializeObject(retOnlineData)
        dict("players") = request.players
        dict("boardResults") = request.boardResults
        Dim queryString = dict.ToString()
        Return Await GetAsync(Of SessionOnlineDataRetrievalResult)($"{SessionRetrieveOnlineData}?{queryString}")
    End Function

    Public Async Function InitializeOnlineEventAsync(request As SessionInitializeOnlineEventRequest) As Task(Of CommunicationResult)
        ' Returns the base CommunicationResult, so only Success and Errors are available to the
        ' caller.
        Return Await PostAsync(Of SessionInitializeOnlineEventRequest, CommunicationResult)(request, SessionInitializeOnlineEvent)
    End Function


    ''' <summary>
    ''' Only a 200 status is read as the server's answer. Any other status, and any network or JSON
    ''' error, becomes a failed result, as in PostAsync.
    ''' </summary>
    Private Async Function GetAsync(Of TResponse As {CommunicationResult, New})(resource As String) As Task(Of TResponse)
        ' A new HttpClient is created and disposed per call; the timeout covers sending and
        ' reading the response headers.
        Try
            Using httpClient As HttpClient = New HttpClient()
                httpClient.Timeout = TimeSpan.FromSeconds(TimeOutInSeconds)
                Dim httpResponse As HttpResponseMessage = Await httpClient.SendAsync(New HttpRequestMessage(HttpMethod.Get, $"{Endpoint}/{resource}"))
                If httpResponse.StatusCode <> Net.HttpStatusCode.OK Then
                    Return New TResponse() With {
                        .Success = False,
                        .Errors = New List(Of String) From {httpResponse.ReasonPhrase}
                    }
                End If
                Dim jsonResponse As String = Await httpResponse.Content.ReadAsStringAsync()
                ' A body of "null" or an empty body deserializes to Nothing, and that Nothing is
                ' returned to the caller as is.
                Return JsonConvert.DeserializeObject(Of TResponse)(jsonResponse)
            End Using
        Catch ex As Exception
            Logger.Error(ex)
            Return New TResponse() With {
                .Success = False,
                .Errors = New List(Of String) From {$"External error: {ex.Message}"}
            }
        End Try
    End Function
    Private Async Function PostAsync(Of TRequest As CommunicationRequest, TResponse As {CommunicationResult, New})(request As TRequest, resource As String) As Task(Of TResponse)
        Logger.Debug($"Endpoint: {Endpoint}, Action: {resource}")
        Try
            Using httpClient As HttpClient = New HttpClient()
                httpClient.Timeout = TimeSpan.FromSeconds(TimeOutInSeconds)
                ' Serialized once; the same string is used for the length test, the compression
                ' and the debug log.
                Dim requestObject As String = JsonConvert.SerializeObject(request)


                Dim httpRequest As HttpRequestMessage = New HttpRequestMessage(HttpMethod.Post, $"{Endpoint}/{resource}")

                ' Above the threshold, the body is sent as gzip bytes with Content-Encoding gzip
                ' and an explicit length. Otherwise it is sent as UTF-8 StringContent.
                If requestObject.Length > CompressionThreshold Then
                    Dim gzipContent = GetGZipCompressedString(requestObject)
                    Dim compressedStream = New MemoryStream(gzipContent)
                    Dim compressedContent = New StreamContent(compressedStream)
                    compressedContent.Headers.Add("Content-Encoding", "gzip")
                    compressedContent.Headers.ContentType = New System.Net.Http.Headers.MediaTypeHeaderValue("application/json")
                    ' The length is the compressed byte count, which is what goes over the wire.
                    compressedContent.Headers.ContentLength = compressedStream.Length
                    httpRequest.Content = compressedContent
                    ' Base64 makes the binary gzip payload printable in the log; the uncompressed
                    ' branch logs the JSON text instead.
                    Logger.Debug($"Gzipped content(as base64 string): {System.Convert.ToBase64String(gzipContent)}")
                Else
                    httpRequest.Content = New StringContent(requestObject, UTF8, "application/json")
                    Logger.Debug($"Uncompressed content: {requestObject}")

                End If
                Dim httpResponse = Await httpClient.SendAsync(httpRequest)
                If httpResponse.StatusCode <> Net.HttpStatusCode.OK Then
                    Dim rejectedResult = New TResponse() With {
                    .Success = False,
                    .Errors = New List(Of String) From {httpResponse.ReasonPhrase}
                }
                    ' The body of a rejected response is read and discarded; only ReasonPhrase
                    ' reaches the caller.
                    Await httpResponse.Content.ReadAsStringAsync()
                    Logger.Debug($"{resource} rejected by the server: {httpResponse.StatusCode}: '{httpResponse.ReasonPhrase}'")
                    Return rejectedResult
                End If
                Dim jsonResponse = Await httpResponse.Content.ReadAsStringAsync()
                Dim resultObject = JsonConvert.DeserializeObject(Of TResponse)(jsonResponse)
                ' If the body deserializes to Nothing, reading Success throws a
                ' NullReferenceException. The Catch below turns this into an "External error"
                ' result.
                If resultObject.Success Then
                    Logger.Debug($"Processing '{resource}' succeeded.")
                Else
                    Logger.Debug($"Processing '{resource}' failed:")
                    ' A result with Success False but Errors Nothing throws here and also ends in
                    ' the Catch.
                    For Each [error] In resultObject.Errors
                        Logger.Debug($"   -{[error]}")
                    Next
                End If
                ' Returned from inside the Using block, so the client is disposed only after the
                ' result is produced.
                Return resultObject
            End Using
        Catch ex As Exception
            ' Timeouts, connection failures and JSON errors all arrive here and become one
            ' "External error: " message.
            Logger.Error(ex)
            Return New TResponse() With {
                .Success = False,
                .Errors = New List(Of String) From {$"External error: {ex.Message}"}
            }
        End Try
    End Function
End Class
