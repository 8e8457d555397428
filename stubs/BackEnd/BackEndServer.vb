' A stand-in for the club's online back end, which can't be had here. It answers the routes that
' ApiClient and RestClientWrapper call, from state kept in memory that starts from clubs.json.

''' <summary>
''' A club, its verification code and its online events.
''' </summary>
Public Class Club
    Public Property clubNumber As String
    Public Property verificationCode As String
    Public Property events As New List(Of OnlineEvent)
End Class

''' <summary>
''' An online event with the players who entered it online.
''' </summary>
Public Class OnlineEvent
    Inherits [Event]
    Public Property players As New List(Of OnlinePlayer)
End Class

''' <summary>
''' What the back end keeps of one session. The handed-out counts mark where "new" starts.
''' </summary>
Public Class StoredSession
    Public Property clubNumber As String
    Public Property created As SessionCreatorRequest
    Public Property sections As New List(Of section)
    Public Property players As New List(Of OnlinePlayer)
    Public Property handrecords As New List(Of handrecord)
    Public Property boardAnalysis As New List(Of boardanalysis)
    Public Property movements As New List(Of movement)
    Public Property boardResults As New List(Of boardresult)
    Public Property boardPercentages As New List(Of BoardPercentage)
    Public Property rankings As New List(Of ranking)
    Public Property tdCalls As New List(Of tdcall)
    Public Property onlineEventGuid As String
    Public Property roundDurations As New List(Of SessionInitializeOnlineEventRequest.Section)
    Public Property finished As Boolean
    Public boardResultsHandedOut As Integer
    Public playersHandedOut As Integer
End Class

Public Class BackEndServer
    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _slowSeconds As Double
    Private ReadOnly _postRoutes As Dictionary(Of String, Func(Of Club, JObject, CommunicationResult))

    Public ReadOnly Property Clubs As List(Of Club)
    Public ReadOnly Property Sessions As New Dictionary(Of String, StoredSession)

    Public Sub New(prefix As String, Optional slowSeconds As Double = 3, Optional dataFile As String = Nothing)
        _listener.Prefixes.Add(prefix)
        _slowSeconds = slowSeconds
        Clubs = JsonConvert.DeserializeObject(Of List(Of Club))(File.ReadAllText(If(dataFile, Path.Combine(AppContext.BaseDirectory, "clubs.json"))))
        _postRoutes = New Dictionary(Of String, Func(Of Club, JObject, CommunicationResult)) From {
            {"session/alive", Function(club, body) Done()},
            {"session/create", AddressOf Create},
            {"session/initialize", AddressOf Initialize},
            {"session/updateboardresults", AddressOf UpdateBoardResults},
            {"session/updaterankings", Function(club, body) Keep(club, body, Sub(s) s.rankings.AddRange(body("rankings").ToObject(Of List(Of ranking))()))},
            {"session/tdcalls", Function(club, body) Keep(club, body, Sub(s) s.tdCalls.AddRange(body("tdCalls").ToObject(Of List(Of tdcall))()))},
            {"session/finish", Function(club, body) Keep(club, body, Sub(s) s.finished = True)},
            {"session/retrieveonlineevents", AddressOf RetrieveOnlineEvents},
            {"session/initializeonlineevent", AddressOf InitializeOnlineEvent}
        }
    End Sub

    Public Sub Start()
        _listener.Start()
        Task.Run(AddressOf Listen)
    End Sub

    Public Sub [Stop]()
        _listener.Close()
    End Sub

    Private Async Function Listen() As Task
        While _listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = Await _listener.GetContextAsync()
            Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is ObjectDisposedException
                Return
            End Try
            Dim unused = Task.Run(Sub() Answer(context))
        End While
    End Function

    Private Sub Answer(context As HttpListenerContext)
        Dim response = context.Response
        Try
            Dim route = context.Request.Url.AbsolutePath.Trim("/"c)
            Dim asked = context.Request.QueryString("responseTime")
            If route = "session/slowresponse" Then Thread.Sleep(TimeSpan.FromSeconds(If(asked Is Nothing, _slowSeconds, Double.Parse(asked, CultureInfo.InvariantCulture))))
            Dim result As CommunicationResult
            SyncLock Sessions
                result = Dispatch(context.Request, route)
            End SyncLock
            If result Is Nothing Then
                response.StatusCode = 404
            Else
                Dim json = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(result))
                response.ContentType = "application/json"
                response.OutputStream.Write(json, 0, json.Length)
            End If
        Catch ex As Exception
            response.StatusCode = 400
        End Try
        response.Close()
    End Sub

    ''' <summary>
    ''' The answer to one call, or Nothing for an unknown route.
    ''' </summary>
    Private Function Dispatch(request As HttpListenerRequest, route As String) As CommunicationResult
        If request.HttpMethod = "POST" AndAlso _postRoutes.ContainsKey(route) Then
            Dim body = JObject.Parse(ReadBody(request))
            Dim club = FindClub(body)
            If club Is Nothing Then Return Failed("Unknown club or wrong verification code.")
            Return _postRoutes(route)(club, body)
        End If
        If request.HttpMethod <> "GET" Then Return Nothing
        Select Case route
            Case "session/slowresponse"
                Return New SlowResponseResult With {.Success = True, .ResultType = "slowresponse"}
            Case "session/retrieveboardresults"
                Return RetrieveBoardResults(request.QueryString)
            Case "session/retrieveonlinedata"
                Return RetrieveOnlineData(request.QueryString)
        End Select
        Dim parts = route.Split("/"c)
        If parts.Length = 2 AndAlso parts(0) = "session" Then Return RetrieveSession(Uri.UnescapeDataString(parts(1)))
        Return Nothing
    End Function

    Private Shared Function ReadBody(request As HttpListenerRequest) As String
        Dim input = request.InputStream
        If request.Headers("Content-Encoding") = "gzip" Then input = New GZipStream(input, CompressionMode.Decompress)
        Using reader As New StreamReader(input, Encoding.UTF8)
            Return reader.ReadToEnd()
        End Using
    End Function

    Private Function FindClub(request As JObject) As Club
        Return Clubs.FirstOrDefault(Function(c) c.clubNumber = CStr(request("clubNumber")) AndAlso c.verificationCode = CStr(request("verificationCode")))
    End Function

    Private Function FindSession(club As Club, request As JObject) As StoredSession
        Dim session As StoredSession = Nothing
        If Sessions.TryGetValue(If(CStr(request("internalid")), ""), session) AndAlso session.clubNumber = club.clubNumber Then Return session
        Return Nothing
    End Function

    Private Shared Function Done() As CommunicationResult
        Return New CommunicationResult With {.Success = True}
    End Function

    Private Shared Function Failed(message As String) As CommunicationResult
        Return New CommunicationResult With {.Success = False, .Errors = New List(Of String) From {message}}
    End Function

    ''' <summary>
    ''' Applies a change to the session the request names, or fails when the club has no such session.
    ''' </summary>
    Private Function Keep(club As Club, request As JObject, change As Action(Of StoredSession)) As CommunicationResult
        Dim session = FindSession(club, request)
        If session Is Nothing Then Return Failed($"Unknown session '{request("internalid")}'.")
        change(session)
        Return Done()
    End Function

    Private Function Create(club As Club, body As JObject) As CommunicationResult
        Dim request = body.ToObject(Of SessionCreatorRequest)()
        Sessions(request.internalid) = New StoredSession With {.clubNumber = club.clubNumber, .created = request}
        Return Done()
    End Function

    Private Function Initialize(club As Club, body As JObject) As CommunicationResult
        Return Keep(club, body, Sub(s)
                                    s.sections = body("sections").ToObject(Of List(Of section))()
                                    s.players = body("players").ToObject(Of List(Of OnlinePlayer))()
                                    s.handrecords = body("handrecords").ToObject(Of List(Of handrecord))()
                                    s.boardAnalysis = body("boardAnalysis").ToObject(Of List(Of boardanalysis))()
                                    s.movements = body("movements").ToObject(Of List(Of movement))()
                                End Sub)
    End Function

    ''' <summary>
    ''' Board results carry a scoreId; the board percentages that come on the same route don't.
    ''' </summary>
    Private Function UpdateBoardResults(club As Club, body As JObject) As CommunicationResult
        Return Keep(club, body, Sub(s)
                                    For Each item As JObject In body("boardresults")
                                        If item.ContainsKey("scoreId") Then
                                            s.boardResults.Add(item.ToObject(Of boardresult)())
                                        Else
                                            s.boardPercentages.Add(item.ToObject(Of BoardPercentage)())
                                        End If
                                    Next
                                End Sub)
    End Function

    Private Function RetrieveOnlineEvents(club As Club, body As JObject) As CommunicationResult
        Return New RetrieveOnlineSessionsResult With {
            .Success = True,
            .Events = club.events.Select(Function(e) New [Event] With {
                .Guid = e.Guid, .Name = e.Name, .StartTime = e.StartTime, .EventType = e.EventType,
                .Status = e.Status, .SessionInternalId = e.SessionInternalId, .ProcessingFee = e.ProcessingFee
            }).ToList()
        }
    End Function

    ''' <summary>
    ''' Links the event to the session, keeps the round durations and adds the event's players.
    ''' </summary>
    Private Function InitializeOnlineEvent(club As Club, body As JObject) As CommunicationResult
        Dim request = body.ToObject(Of SessionInitializeOnlineEventRequest)()
        Dim onlineEvent = club.events.FirstOrDefault(Function(e) e.Guid = request.onlineEventGuid)
        If onlineEvent Is Nothing Then Return Failed($"Unknown event '{request.onlineEventGuid}'.")
        Return Keep(club, body, Sub(s)
                                    s.onlineEventGuid = onlineEvent.Guid
                                    s.roundDurations = If(request.sections, New List(Of SessionInitializeOnlineEventRequest.Section))
                                    s.players.AddRange(onlineEvent.players)
                                    onlineEvent.SessionInternalId = request.internalid
                                End Sub)
    End Function

    Private Function RetrieveSession(internalid As String) As CommunicationResult
        Dim session As StoredSession = Nothing
        If Not Sessions.TryGetValue(internalid, session) Then Return Failed($"Unknown session '{internalid}'.")
        Return New SessionRetrievalResult With {
            .Success = True,
            .ResultType = "session",
            .Result = New SessionRetrievalRequest With {.internalid = internalid, .name = session.created.name, .clubNumber = session.clubNumber}
        }
    End Function

    ''' <summary>
    ''' The session that the sessionDTO query parameter names, checked against its club as a POST is.
    ''' </summary>
    Private Function SessionOf(query As Specialized.NameValueCollection, ByRef failure As CommunicationResult) As StoredSession
        Dim dto = JObject.Parse(query("sessionDTO"))
        Dim club = FindClub(dto)
        If club Is Nothing Then
            failure = Failed("Unknown club or wrong verification code.")
            Return Nothing
        End If
        Dim session = FindSession(club, dto)
        If session Is Nothing Then failure = Failed($"Unknown session '{dto("internalid")}'.")
        Return session
    End Function

    ''' <summary>
    ''' all gives every item, new those not handed out before, none an empty list.
    ''' </summary>
    Private Shared Function Take(Of T)(items As List(Of T), ByRef handedOut As Integer, queue As String) As List(Of T)
        If queue = "none" Then Return New List(Of T)
        Dim start = If(queue = "new", handedOut, 0)
        handedOut = items.Count
        Return items.Skip(start).ToList()
    End Function

    Private Shared Function KnownQueue(ParamArray queues As String()) As Boolean
        Return queues.All(Function(q) q = "all" OrElse q = "new" OrElse q = "none")
    End Function

    Private Function RetrieveBoardResults(query As Specialized.NameValueCollection) As CommunicationResult
        Dim failure As CommunicationResult = Nothing
        Dim session = SessionOf(query, failure)
        If session Is Nothing Then Return failure
        Dim queue = query("resultQueue")
        If Not KnownQueue(queue) Then Return Failed($"Unknown resultQueue '{queue}'.")
        Return New SessionBoardResultsRetrievalResult With {
            .Success = True,
            .ResultType = queue,
            .BoardResults = Take(session.boardResults, session.boardResultsHandedOut, queue)
        }
    End Function

    Private Function RetrieveOnlineData(query As Specialized.NameValueCollection) As CommunicationResult
        Dim failure As CommunicationResult = Nothing
        Dim session = SessionOf(query, failure)
        If session Is Nothing Then Return failure
        If Not KnownQueue(query("players"), query("boardResults")) Then Return Failed("players and boardResults must each be all, new or none.")
        Return New SessionOnlineDataRetrievalResult With {
            .Success = True,
            .ResultType = "onlinedata",
            .Players = Take(session.players, session.playersHandedOut, query("players")),
            .BoardResults = Take(session.boardResults, session.boardResultsHandedOut, query("boardResults"))
        }
    End Function
End Class
