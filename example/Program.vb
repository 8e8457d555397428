' Does the scoring program's part: creates ComRestClientWrapper, points it at the back end (the
' first argument, by default the stand-in on this machine) and runs one session through it.
Module Program
    Sub Main(args As String())
        ' A first argument, when given, replaces the default endpoint, and every call below goes
        ' there.
        Dim wrapper As New ComRestClientWrapper With {.Endpoint = If(args.Length > 0, args(0), "http://127.0.0.1:5080")}
        ' The same club, code and session id are reused on every session call, so the session
        ' created here is the one that is initialized, updated, retrieved and finished.
        Const club = "1001", code = "club-1001-code", id = "example-session"

        Show("IsSessionAlive", wrapper.IsSessionAlive(New ComIsSessionAliveRequest With {.clubNumber = club, .verificationCode = code}))
        Show("CreateSession", wrapper.CreateSession(New ComSessionCreatorRequest With {
            .clubNumber = club, .verificationCode = code, .internalid = id,
            .name = "Monday pairs", .startDate = "2026-12-21", .startTime = "19:30", .bcsversion = "1.0"}))

        ' Sections and players are added through their collections, but hand records go through
        ' the request's AddHandrecord.
        Dim init As New ComSessionInitializerRequest With {.clubNumber = club, .verificationCode = code, .internalid = id}
        init.sections.Add(New ComSection With {.sectionNumber = "1", .sectionLetter = "A", .scoringGroup = "1", .winners = "2", .scoringMethodID = "1"})
        init.players.Add(New ComPlayer With {.sectionNumber = "1", .pairNumber = "1", .playerNumber = "1", .direction = "NS", .memberNumber = "4711", .playerName = "Ann Berg"})
        init.players.Add(New ComPlayer With {.sectionNumber = "1", .pairNumber = "1", .playerNumber = "2", .direction = "NS", .memberNumber = "4712", .playerName = "Bob Dahl"})
        init.players.Add(New ComPlayer With {.sectionNumber = "1", .pairNumber = "2", .playerNumber = "1", .direction = "EW", .memberNumber = "4713", .playerName = "Cia Ek"})
        init.AddHandrecord(New ComHandRecord With {.sectionNumber = "1", .board = "1",
            .northSpades = "AKQ", .northHearts = "J109", .northDiamonds = "876", .northClubs = "5432",
            .eastSpades = "J109", .eastHearts = "876", .eastDiamonds = "5432", .eastClubs = "AKQ",
            .southSpades = "876", .southHearts = "5432", .southDiamonds = "AKQ", .southClubs = "J109",
            .westSpades = "5432", .westHearts = "AKQ", .westDiamonds = "J109", .westClubs = "876"})
        Show("InitializeSession", wrapper.InitializeSession(init))

        Dim results As New ComBoardResultsUpdaterRequest With {.clubNumber = club, .verificationCode = code, .internalid = id}
        ' scoreId is set, while contractDoubleRedouble, result and unusualScore are empty strings
        ' rather than left out.
        results.boardresults.Add(New ComBoardResult With {.scoreId = "1", .sectionNumber = "1", .pairNumber = "1", .direction = "NS",
            .board = "1", .round = "1", .contractLevel = "3", .contractTrump = "NT", .contractDoubleRedouble = "",
            .tricks = "9", .declarer = "N", .leadcard = "S2", .score = "400", .directionPlayed = "NS", .result = "", .unusualScore = ""})
        Show("UpdateBoardResults", wrapper.UpdateBoardResults(results))

        Dim session = wrapper.RetrieveSession(New ComSessionRetrievalRequest With {.clubNumber = club, .verificationCode = code, .internalid = id})
        Show("RetrieveSession", session)
        ' InternalId and Name are read only when Success is True.
        If session.Success Then Console.WriteLine($"  {session.InternalId}: {session.Name}")
        ' Only this request uses capitalized member names. Visual Basic ignores case, so they bind
        ' to the same members as the other requests.
        Show("FinishSession", wrapper.FinishSession(New ComSessionFinisherRequest With {.ClubNumber = club, .VerificationCode = code, .Internalid = id}))
    End Sub

    Private Sub Show(name As String, result As Object)
        ' result is Object, so Success and Errors are looked up at run time. Any response passed
        ' in must have both, and Errors must convert to a String array. Each error is added after
        ' "; ", so two errors print as "Success False; a; b".
        Console.WriteLine($"{name}: Success {result.Success}{String.Concat(CType(result.Errors, String()).Select(Function(e) "; " & e))}")
    End Sub
End Module
