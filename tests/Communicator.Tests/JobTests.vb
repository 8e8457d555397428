''' <summary>
''' The back-end stand-in on a free port of this machine, with a slow response of two seconds.
''' </summary>
Public Class BackEndFixture
    Implements IDisposable
    ''' <summary>
    ''' LocalEndpoint picks a port where nothing listens. Field initializers run in declaration
    ''' order before the constructor body, so Endpoint is set before Server is built from it.
    ''' </summary>
    Public ReadOnly Endpoint As String = LocalEndpoint()
    ''' <summary>
    ''' The server gets the endpoint with a trailing slash, while the wrappers get the bare
    ''' Endpoint. 2 is the delay in seconds that session/slowresponse uses when the call asks for no
    ''' responseTime, and SlowResponseWithinAndPastTheTimeout counts on it.
    ''' </summary>
    Public ReadOnly Server As New BackEndServer(Endpoint & "/", 2)

    Public Sub New()
        ' xUnit's class fixture builds this once for JobTests. Every test in the class shares this
        ' server and its stored sessions, so each test uses its own internalid.
        Server.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Stop()
    End Sub
End Class

''' <summary>
''' One test a job, through ComRestClientWrapper as the scoring program calls it, against the stand-in.
''' </summary>
Public Class JobTests
    Implements IClassFixture(Of BackEndFixture)
    ''' <summary>
    ''' The server accepts Club with Code, as IsSessionAlive shows. EventGuid must match one of the
    ''' events GetOnlineSessions lists, because GetOnlineSessionsAndInitializeOnlineSession looks it
    ''' up there with Single.
    ''' </summary>
    Private Const Club = "1001", Code = "club-1001-code", EventGuid = "7c1f5a2e-3d4b-4f6a-9e8d-1a2b3c4d5e6f"
    Private ReadOnly _backEnd As BackEndFixture

    Public Sub New(backEnd As BackEndFixture)
        _backEnd = backEnd
    End Sub

    ''' <summary>
    ''' A fresh wrapper for each call keeps a changed setting such as TimeOutInSeconds from reaching
    ''' another wrapper.
    ''' </summary>
    Private Function Wrapper() As ComRestClientWrapper
        Return New ComRestClientWrapper With {.Endpoint = _backEnd.Endpoint}
    End Function

    ''' <summary>
    ''' Creates the session through the wrapper, asserts success and returns the server's own stored
    ''' record for it. Later assertions read that record after further calls, so they rely on the
    ''' server updating it in place.
    ''' </summary>
    Private Function CreatedSession(wrapper As ComRestClientWrapper, id As String) As StoredSession
        Assert.True(wrapper.CreateSession(New ComSessionCreatorRequest With {
            .clubNumber = Club, .verificationCode = Code, .internalid = id, .name = "Session " & id,
            .startDate = "2026-12-21", .startTime = "19:30", .bcsversion = "1.0"}).Success)
        Return _backEnd.Server.Sessions(id)
    End Function

    ''' <summary>
    ''' Only scoreId and board vary between calls. The fixed score of 420 is what
    ''' UpdateBoardResultsThenGetOnlineBoardResults reads back.
    ''' </summary>
    Private Shared Function BoardResult(scoreId As String, board As String) As ComBoardResult
        Return New ComBoardResult With {.scoreId = scoreId, .sectionNumber = "1", .pairNumber = "1", .direction = "NS",
            .board = board, .round = "1", .contractLevel = "4", .contractTrump = "S", .tricks = "10", .declarer = "N", .score = "420"}
    End Function

    ''' <summary>
    ''' Items are typed Object so the same request can carry ComBoardResult or ComBoardPercentage
    ''' values, as UpdateBoardPercentages does. They are added in the order given.
    ''' </summary>
    Private Function BoardResultsRequest(id As String, ParamArray items As Object()) As ComBoardResultsUpdaterRequest
        Dim request As New ComBoardResultsUpdaterRequest With {.clubNumber = Club, .verificationCode = Code, .internalid = id}
        For Each item In items
            request.boardresults.Add(item)
        Next
        Return request
    End Function

    <Fact>
    Public Sub IsSessionAlive()
        Dim wrapper = Me.Wrapper()
        Assert.True(wrapper.IsSessionAlive(New ComIsSessionAliveRequest With {.clubNumber = Club, .verificationCode = Code}).Success)
        ' A wrong verification code must give Success False and exactly one error with this text.
        Dim refused = wrapper.IsSessionAlive(New ComIsSessionAliveRequest With {.clubNumber = Club, .verificationCode = "wrong"})
        Assert.False(refused.Success)
        Assert.Equal("Unknown club or wrong verification code.", refused.Errors.Single())
    End Sub

    <Fact>
    Public Sub CreateSessionThenRetrieveSession()
        Dim wrapper = Me.Wrapper()
        CreatedSession(wrapper, "create-1")
        ' Club, code and internalid are sent, and the answer must carry the name set at creation.
        Dim session = wrapper.RetrieveSession(New ComSessionRetrievalRequest With {.clubNumber = Club, .verificationCode = Code, .internalid = "create-1"})
        Assert.True(session.Success)
        Assert.Equal("create-1", session.InternalId)
        Assert.Equal("Session create-1", session.Name)
    End Sub

    <Fact>
    Public Sub InitializeSessionSendsALargeBodyGzipped()
        Dim wrapper = Me.Wrapper()
        Dim stored = CreatedSession(wrapper, "init-1")
        Dim request As New ComSessionInitializerRequest With {.clubNumber = Club, .verificationCode = Code, .internalid = "init-1"}
        request.sections.Add(New ComSection With {.sectionNumber = "1", .sectionLetter = "A", .scoringGroup = "1", .winners = "2", .scoringMethodID = "3"})
        ' Each of four boards adds one hand record, analysis, movement and player, with the board
        ' number folded into a field so that order can be checked. For example, board 2 gives
        ' westClubs J92 and westHcp 12.
        For board = 1 To 4
            request.AddHandrecord(New ComHandRecord With {.sectionNumber = "1", .board = board.ToString(), .northSpades = "AKQ", .westClubs = "J9" & board})
            request.AddBoardAnalysis(New ComBoardAnalysis With {.sectionNumber = "1", .board = board.ToString(), .northNotrump = "9", .westHcp = "1" & board})
            request.movements.Add(New ComMovement With {.sectionNumber = "1", .pairNumber = board.ToString(), .pairDirection = "NS", .round = "1",
                .opponentPairNumber = board.ToString(), .opponentPairDirection = "EW", .table = board.ToString(), .direction = "NS", .boards = "1-4"})
            request.players.Add(New ComPlayer With {.sectionNumber = "1", .pairNumber = board.ToString(), .playerNumber = "1", .direction = "NS",
                .memberNumber = "47" & board, .playerName = "Player " & board})
        Next
        ' The wrapper's answer alone proves little, so the assertions below read the server's
        ' stored session to show the whole body arrived in order.
        Assert.True(wrapper.InitializeSession(request).Success)
        Assert.Equal("3", stored.sections.Single().scoringMethodID)
        Assert.Equal({"J91", "J92", "J93", "J94"}, stored.handrecords.Select(Function(h) h.westClubs))
        Assert.Equal({"11", "12", "13", "14"}, stored.boardAnalysis.Select(Function(a) a.westHcp))
        Assert.Equal({"EW", "EW", "EW", "EW"}, stored.movements.Select(Function(m) m.opponentPairDirection))
        Assert.Equal("Player 4", stored.players(3).playerName)
    End Sub

    <Fact>
    Public Sub UpdateBoardResultsThenGetOnlineBoardResults()
        Dim wrapper = Me.Wrapper()
        CreatedSession(wrapper, "results-1")
        ' Two results, scoreIds 1 and 2, are stored in one call.
        Assert.True(wrapper.UpdateBoardResults(BoardResultsRequest("results-1", BoardResult("1", "1"), BoardResult("2", "2"))).Success)
        Dim fetch = Function(queue As String) wrapper.GetOnlineBoardResults(New ComSessionRetrieveBoardResultsRequest With {
            .clubNumber = Club, .verificationCode = Code, .internalid = "results-1", .resultQueue = queue})
        ' The new queue returns results not yet fetched: the first fetch gets both, in the order
        ' they were sent.
        Dim fresh = fetch("new")
        Assert.True(fresh.Success)
        Assert.Equal({"1", "2"}, fresh.BoardResults.Select(Function(r) r.scoreId))
        Assert.Equal("420", fresh.BoardResults(1).score)
        ' A second new fetch finds nothing left, while all still returns both. So new tracks what
        ' was already delivered, and all ignores that.
        Assert.Empty(fetch("new").BoardResults)
        Assert.Equal(2, fetch("all").BoardResults.Length)
    End Sub

    <Fact>
    Public Sub UpdateBoardPercentages()
        Dim wrapper = Me.Wrapper()
        Dim stored = CreatedSession(wrapper, "percent-1")
        Dim percentage As New ComBoardPercentage With {.sectionNumber = "1", .pairNumber = "3", .direction = "EW", .board = "7", .result = "62.5"}
        ' The percentage travels in a ComBoardResultsUpdaterRequest, yet the server files it under
        ' boardPercentages and leaves boardResults empty.
        Assert.True(wrapper.UpdateBoardPercentages(BoardResultsRequest("percent-1", percentage)).Success)
        Assert.Equal("62.5", stored.boardPercentages.Single().result)
        Assert.Empty(stored.boardResults)
    End Sub

    <Fact>
    Public Sub UpdateSessionRankings()
        Dim wrapper = Me.Wrapper()
        Dim stored = CreatedSession(wrapper, "rank-1")
        Dim request As New ComSessionRankingsUpdaterRequest With {.clubNumber = Club, .verificationCode = Code, .internalid = "rank-1"}
        request.rankings.Add(New ComRanking With {.sectionNumber = "1", .pairNumber = "4", .direction = "NS", .rankNumber = "1", .result = "58.3"})
        Assert.True(wrapper.UpdateSessionRankings(request).Success)
        Assert.Equal("58.3", stored.rankings.Single().result)
    End Sub

    <Fact>
    Public Sub UpdateTdCalls()
        Dim wrapper = Me.Wrapper()
        Dim stored = CreatedSession(wrapper, "td-1")
        Dim request As New ComTdCallsRequest With {.clubNumber = Club, .verificationCode = Code, .internalid = "td-1"}
        request.tdCalls.Add(New ComTdCall With {.sectionNumber = "1", .round = "2", .table = "5", .time = "20:14"})
        Dim result = wrapper.UpdateTdCalls(request)
        Assert.True(result.Success)
        Assert.Equal("5", stored.tdCalls.Single().table)
        ' Success is writable on the result, and the test checks that the set value reads back.
        result.Success = False
        Assert.False(result.Success)
    End Sub

    <Fact>
    Public Sub FinishSession()
        Dim wrapper = Me.Wrapper()
        Dim stored = CreatedSession(wrapper, "finish-1")
        Assert.True(wrapper.FinishSession(New ComSessionFinisherRequest With {.ClubNumber = Club, .VerificationCode = Code, .Internalid = "finish-1"}).Success)
        Assert.True(stored.finished)
        Dim unknown = wrapper.FinishSession(New ComSessionFinisherRequest With {.ClubNumber = Club, .VerificationCode = Code, .Internalid = "no-such"})
        Assert.Equal("Unknown session 'no-such'.", unknown.Errors.Single())
    End Sub

    <Fact>
    Public Sub SlowResponseWithinAndPastTheTimeout()
        ' Asking the server to wait 1 second succeeds under the wrapper's default timeout.
        Assert.True(Wrapper().SlowResponse(1).Success)
        Dim impatient = Wrapper()
        impatient.TimeOutInSeconds = 1
        ' With no responseTime the server waits its default 2 seconds, which is past the 1-second
        ' timeout. The wrapper must report this as an error starting with External error instead
        ' of throwing.
        Dim late = impatient.SlowResponse()
        Assert.False(late.Success)
        Assert.StartsWith("External error", late.Errors(0))
        ' A zero delay returns at once, so the same wrapper succeeds again after a timed-out call.
        Assert.True(impatient.SlowResponse(0).Success)
        ' RestClientWrapper is checked the same way, but only for some error, not for its wording.
        Dim rest As New RestClientWrapper With {.Endpoint = _backEnd.Endpoint, .TimeOutInSeconds = 1}
        Dim restLate = rest.SlowResponse(2)
        Assert.False(restLate.Success)
        Assert.NotEmpty(restLate.Errors)
        Assert.True(rest.SlowResponse(0).Success)
    End Sub

    <Fact>
    Public Sub GetOnlineSessionsAndInitializeOnlineSession()
        Dim wrapper = Me.Wrapper()
        Dim stored = CreatedSession(wrapper, "online-1")
        Dim listed = wrapper.GetOnlineSessions(New ComGetOnlineSessionsRequest With {.ClubNumber = Club, .VerificationCode = Code})
        Assert.True(listed.Success)
        ' These two event names and the fee of 150 on the first event come from the server's own
        ' list, not from anything the test sent.
        Assert.Equal({"Monday pairs online", "Thursday teams online"}, listed.Events.Select(Function(e) e.Name))
        Assert.Equal(150, listed.Events(0).ProcessingFee)

        Dim link As New ComInitializeOnlineSessionRequest With {.ClubNumber = Club, .VerificationCode = Code, .InternalId = "online-1", .OnlineEventGuid = EventGuid}
        ' AddSection's second value, 15, is what the server stores as roundDuration.
        link.AddSection(1, 15)
        Assert.True(wrapper.InitializeOnlineSession(link).Success)
        Assert.Equal(15, stored.roundDurations.Single().roundDuration)
        Dim relisted = wrapper.GetOnlineSessions(New ComGetOnlineSessionsRequest With {.ClubNumber = Club, .VerificationCode = Code})
        ' After linking, the event with EventGuid names the linked session. Single also requires
        ' exactly one listed event with that Guid.
        Assert.Equal("online-1", relisted.Events.Single(Function(e) e.Guid = EventGuid).SessionInternalId)
    End Sub

    <Fact>
    Public Sub GetOnlineData()
        Dim wrapper = Me.Wrapper()
        CreatedSession(wrapper, "data-1")
        Dim link As New ComInitializeOnlineSessionRequest With {.ClubNumber = Club, .VerificationCode = Code, .InternalId = "data-1", .OnlineEventGuid = EventGuid}
        ' The session is linked without AddSection, and then one result, scoreId 9, is stored.
        Assert.True(wrapper.InitializeOnlineSession(link).Success)
        Assert.True(wrapper.UpdateBoardResults(BoardResultsRequest("data-1", BoardResult("9", "3"))).Success)
        Dim fetch = Function(players As String, boardResults As String) wrapper.GetOnlineData(New ComSessionRetrieveOnlinaDataRequest With {
            .clubNumber = Club, .verificationCode = Code, .internalid = "data-1", .players = players, .boardResults = boardResults})

        ' The players come from the server's own list. The none queue leaves board results empty
        ' and, as the next fetch shows, leaves result 9 still new.
        Dim all = fetch("all", "none")
        Assert.True(all.Success)
        Assert.Equal({"Ann Berg", "Bob Dahl"}, all.Players.Select(Function(p) p.firstName & " " & p.lastName))
        Assert.Empty(all.BoardResults)
        ' No player counts as new here, while the stored result is returned once. After that, all
        ' still gives both players, and a later new fetch of results gives nothing.
        Dim fresh = fetch("new", "new")
        Assert.Empty(fresh.Players)
        Assert.Equal("9", fresh.BoardResults.Single().scoreId)
        Assert.Equal(2, fetch("all", "all").Players.Length)
        Assert.Empty(fetch("none", "new").BoardResults)
    End Sub

    <Fact>
    Public Sub RestClientWrapperSessionCalls()
        Dim rest As New RestClientWrapper With {.Endpoint = _backEnd.Endpoint, .TimeOutInSeconds = 10}
        Assert.True(rest.IsSessionAlive(New IsSessionAliveRequest With {.clubNumber = Club, .verificationCode = Code}).Success)
        Assert.False(rest.IsSessionAlive(New IsSessionAliveRequest With {.clubNumber = Club, .verificationCode = "wrong"}).Success)
        ' RestClientWrapper takes its own request types rather than the Com ones, yet reaches the
        ' same stored sessions.
        Assert.True(rest.CreateSession(New SessionCreatorRequest With {.clubNumber = Club, .verificationCode = Code, .internalid = "rest-1", .name = "Rest session"}).Success)
        Dim stored = _backEnd.Server.Sessions("rest-1")

        Dim init As New SessionInitializerRequest With {.clubNumber = Club, .verificationCode = Code, .internalid = "rest-1"}
        init.sections.Add(New section With {.sectionNumber = "1", .sectionLetter = "A"})
        init.players.Add(New player With {.sectionNumber = "1", .playerName = "Dan Falk"})
        Assert.True(rest.InitializeSession(init).Success)
        Assert.Equal("Dan Falk", stored.players.Single().playerName)

        ' Only internalid is sent here, and the answer wraps the session in Result.
        Dim retrieved = rest.RetrieveSession(New SessionRetrievalRequest With {.internalid = "rest-1"})
        Assert.Equal("Rest session", retrieved.Result.name)

        Dim results As New BoardResultsUpdaterRequest With {.clubNumber = Club, .verificationCode = Code, .internalid = "rest-1"}
        results.boardresults.Add(New boardresult With {.scoreId = "5", .board = "2"})
        Assert.True(rest.UpdateBoardResults(results).Success)
        Dim rankings As New SessionRankingsUpdaterRequest With {.clubNumber = Club, .verificationCode = Code, .internalid = "rest-1"}
        rankings.rankings.Add(New ranking With {.pairNumber = "2", .rankNumber = "1"})
        Assert.True(rest.UpdateSessionRankings(rankings).Success)
        Dim calls As New TdCallRequest With {.clubNumber = Club, .verificationCode = Code, .internalid = "rest-1"}
        calls.tdCalls.Add(New tdcall With {.table = "3"})
        Assert.True(rest.UpdateTdCalls(calls).Success)
        ' The four assertions below run after FinishSession, so every earlier update must survive
        ' finishing.
        Assert.True(rest.FinishSession(New SessionFinisherRequest With {.clubNumber = Club, .verificationCode = Code, .internalid = "rest-1"}).Success)
        Assert.Equal("5", stored.boardResults.Single().scoreId)
        Assert.Equal("1", stored.rankings.Single().rankNumber)
        Assert.Equal("3", stored.tdCalls.Single().table)
        Assert.True(stored.finished)
    End Sub

    <Fact>
    Public Sub ANon200AnswerGivesTheReasonPhrase()
        ' The server does not serve this path. The non-200 answer must surface as a single error
        ' holding the HTTP reason phrase, Not Found.
        Dim wrapper As New ComRestClientWrapper With {.Endpoint = _backEnd.Endpoint & "/nowhere"}
        Assert.Equal("Not Found", wrapper.IsSessionAlive(New ComIsSessionAliveRequest With {.clubNumber = Club, .verificationCode = Code}).Errors.Single())
        ' Even an id that another test may have created gets Not Found, because the path is wrong
        ' rather than the session.
        Dim session = wrapper.RetrieveSession(New ComSessionRetrievalRequest With {.internalid = "create-1"})
        Assert.False(session.Success)
        Assert.Equal("Not Found", session.Errors.Single())
    End Sub
End Class
