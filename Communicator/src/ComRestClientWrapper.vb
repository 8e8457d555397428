' Exposes a REST service to COM callers. Each service method creates the ApiClient on first use
' from Endpoint and TimeOutInSeconds, then copies the COM request field by field into the matching
' CommunicatorTypes request. List members are rebuilt as VB Collection objects of new
' CommunicatorTypes items before the async call is awaited with .Result, and the reply is wrapped
' in a Com result type. The client is built only once, so Endpoint and TimeOutInSeconds must be
' set before the first call, or InitializeRestClient must be called again to apply new values.
' Logging and LoggingPath change NLog's process-wide configuration through the static LogManager,
' so their effects reach every logger in the process.
Imports CommunicatorTypes
Imports CommunicatorNetDll
Imports NLog

''' <summary>
''' The three GUIDs become the COM identities of the class, its interface and its events interface;
''' registered COM clients bind to them, so changing any of them breaks existing callers.
''' </summary>
<ComClass(ComRestClientWrapper.ClassId, ComRestClientWrapper.InterfaceId, ComRestClientWrapper.EventsId)>
Public Class ComRestClientWrapper
    ' Public Guids
    Public Const ClassId As String = "f94b9a59-657e-4c90-b269-c4610b271a7f"
    Public Const InterfaceId As String = "13dd886d-c1ae-42a8-8531-9180ca61b63b"
    Public Const EventsId As String = "05fcc1a6-7860-4a8c-80bf-40a0ac9b090f"

    ''' <summary>
    ''' Shared across all instances, and it follows whatever configuration Reconfigure or
    ''' ChangeNLogLocation last applied.
    ''' </summary>
    Private Shared Logger As NLog.Logger = LogManager.GetCurrentClassLogger()
    ''' <summary>
    ''' Nothing until the first service call or an explicit InitializeRestClient; each service
    ''' method checks it and builds it on demand.
    ''' </summary>
    Private _client As ApiClient
    Private _endpoint As String
    ''' <summary>
    ''' Read only at the moment the client is created; setting it afterwards has no effect on an
    ''' existing _client.
    ''' </summary>
    Public Property Endpoint As String
        Get
            Return _endpoint
        End Get
        Set
            _endpoint = Value
            Logger.Debug("CRCW: Endpoint: " & Value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 30 and, like Endpoint, is copied into the client only when the client is
    ''' created.
    ''' </summary>
    Private _timeOutInSeconds As Integer = 30
    Public Property TimeOutInSeconds As Integer
        Get
            Return _timeOutInSeconds
        End Get
        Set
            _timeOutInSeconds = Value
            Logger.Debug("CRCW: TimeOutInSeconds: " & Value)
        End Set
    End Property
    Private _logging As Boolean
    ''' <summary>
    ''' The setter turns Trace and Debug on or off for every current NLog rule through Reconfigure,
    ''' so the value reaches all loggers and not just this class.
    ''' </summary>
    Public Property Logging As Boolean
        Get
            Return _logging
        End Get
        Set
            _logging = Value
            Reconfigure(Value)
        End Set
    End Property
    Private _loggingPath As String
    Public Property LoggingPath As String
        Get
            Return _loggingPath
        End Get
        Set
            _loggingPath = Value
            ' The file is redirected only when Logging is already True, so Logging must be set
            ' before LoggingPath; a path that is Nothing or empty compares equal to "" in VB and
            ' is ignored.
            If Me.Logging AndAlso Me.LoggingPath <> "" Then ChangeNLogLocation(Me.LoggingPath)
        End Set
    End Property

    ''' <summary>
    ''' COM creation needs this parameterless constructor; no client is built here, because Endpoint
    ''' is not known yet.
    ''' </summary>
    Public Sub New()
        Logger.Debug("CRCW: RestClient initialized")
    End Sub

    ''' <summary>
    ''' Sends only the club number and verification code; the reply is wrapped without inspection.
    ''' </summary>
    Public Function IsSessionAlive(cISAReq As ComIsSessionAliveRequest) As ComIsSessionAliveResult
        If _client Is Nothing Then
            InitializeRestClient(EndPoint, timeOutInSeconds)
        End If
        Logger.Debug("CRCW: Entering IsSessionAlive (" & cISAReq.clubNumber & ")")
        Dim isaRequest As IsSessionAliveRequest = New IsSessionAliveRequest() With {
            .clubNumber = cISAReq.clubNumber,
            .verificationCode = cISAReq.verificationCode
        }
        ' .Result blocks the calling COM thread until the HTTP call finishes or the client timeout
        ' expires; a failure surfaces as an AggregateException wrapping the task's exception.
        Dim result = _client.IsSessionAliveAsync(isaRequest).Result
        Return New ComIsSessionAliveResult(result)
    End Function

    ''' <summary>
    ''' Copies the seven session fields one to one and blocks on the reply in the same way as
    ''' IsSessionAlive.
    ''' </summary>
    Public Function CreateSession(cSCReq As ComSessionCreatorRequest) As ComSessionCreatorResult
        If _client Is Nothing Then
            InitializeRestClient(EndPoint, timeOutInSeconds)
        End If

        Logger.Debug("CRCW: Entering CreateSession")
        Dim scRequest As SessionCreatorRequest = New SessionCreatorRequest() With {
                .clubNumber = cSCReq.clubNumber,
                .verificationCode = cSCReq.verificationCode,
                .internalid = cSCReq.internalid,
                .name = cSCReq.name,
                .startDate = cSCReq.startDate,
                .startTime = cSCReq.startTime,
                .bcsversion = cSCReq.bcsversion
        }
        Dim result = _client.CreateSessionAsync(scRequest).Result
        Return New ComSessionCreatorResult(result)
    End Function

    ''' <summary>
    ''' Rebuilds five lists from the COM request, in the order handrecords, boardanalysis,
    ''' movements, players, sections, and then sends one request carrying them all. Each list's
    ''' Count is read for logging before its loop, so a Nothing list throws before any request is
    ''' sent.
    ''' </summary>
    Public Function InitializeSession(cSIReq As ComSessionInitializerRequest) As ComSessionInitializerResult
        If _client Is Nothing Then
            InitializeRestClient(EndPoint, timeOutInSeconds)
        End If
        ' A VB Collection keeps insertion order, so the items reach the request in the same order
        ' as cSIReq.handrecords.
        Dim handrecords = New Collection
        Logger.Debug("CRCW: Nbr of handrecords: " & cSIReq.handrecords.Count.ToString())
        For Each item In cSIReq.handrecords
            handrecords.Add(
                        New handrecord With {
                        .sectionNumber = item.sectionNumber,
                        .board = item.board,
                        .northSpades = item.northSpades,
                        .northHearts = item.northHearts,
                        .northDiamonds = item.northDiamonds,
                        .northClubs = item.northClubs,
                        .eastSpades = item.eastSpades,
                        .eastHearts = item.eastHearts,
                        .eastDiamonds = item.eastDiamonds,
                        .eastClubs = item.eastClubs,
                        .southSpades = item.southSpades,
                        .southHearts = item.southHearts,
                        .southDiamonds = item.southDiamonds,
                        .southClubs = item.southClubs,
                        .westSpades = item.westSpades,
                        .westHearts = item.westHearts,
                        .westDiamonds = item.westDiamonds,
                        .westClubs = item.westClubs
                        }
            )
        Next

        ' Each entry carries the per-direction values for every denomination plus HCP, copied
        ' unchanged for the board and section it names.
        Dim boardanalysis = New Collection
        Logger.Debug("CRCW: Nbr of board analysis: " & cSIReq.boardanalysis.Count.ToString())
        For Each item In cSIReq.boardanalysis
            boardanalysis.Add(
                        New boardanalysis With {
                        .sectionNumber = item.sectionNumber,
                        .board = item.board,
                        .northNotrump = item.northNotrump,
                        .northSpades = item.northSpades,
                        .northHearts = item.northHearts,
                        .northDiamonds = item.northDiamonds,
                        .northClubs = item.northClubs,
                        .northHcp = item.northHcp,
                        .eastNotrump = item.eastNotrump,
                        .eastSpades = item.eastSpades,
                        .eastHearts = item.eastHearts,
                        .eastDiamonds = item.eastDiamonds,
                        .eastClubs = item.eastClubs,
                        .eastHcp = item.eastHcp,
                        .southNotrump = item.southNotrump,
                        .southSpades = item.southSpades,
                        .southHearts = item.southHearts,
                        .southDiamonds = item.southDiamonds,
                        .southClubs = item.southClubs,
                        .southHcp = item.southHcp,
                        .westNotrump = item.westNotrump,
                        .westSpades = item.westSpades,
                        .westHearts = item.westHearts,
                        .westDiamonds = item.westDiamonds,
                        .westClubs = item.westClubs,
                        .westHcp = item.westHcp
                        }
            )
        Next

        ' Each movement row ties a pair, a round and a table to its opponent and its boards; the
        ' rows are passed through without validation.
        Dim movements = New Collection
        Logger.Debug("CRCW: Nbr of movements: " & cSIReq.movements.Count.ToString())
        For Each item In cSIReq.movements
            movements.Add(
                        New movement With {
                        .sectionNumber = item.sectionNumber,
                        .pairNumber = item.pairNumber,
                        .pairDirection = item.pairdirection,
                        .round = item.round,
                        .opponentPairNumber = item.opponentPairNumber,
                        .opponentPairDirection = item.opponentPairDirection,
                        .table = item.table,
                        .direction = item.direction,
                        .boards = item.boards
                        }
            )
        Next

        Dim players = New Collection
        Logger.Debug("CRCW: Nbr of players: " & cSIReq.players.Count.ToString())
        For Each item In cSIReq.players
            ' Every player name is written to the Debug log, so enabling Logging records names.
            Logger.Debug("Name:  " & item.playerName)
            players.Add(
                        New player With {
                        .sectionNumber = item.sectionNumber,
                        .pairNumber = item.pairNumber,
                        .playerNumber = item.playerNumber,
                        .direction = item.direction,
                        .memberNumber = item.memberNumber,
                        .playerName = item.playerName
                        }
            )
        Next

        ' Sections are built last but are set first on the request; the property order in the
        ' initializer does not matter.
        Dim sections = New Collection
        Logger.Debug("CRCW: Nbr of sections: " & cSIReq.sections.Count.ToString())
        For Each item In cSIReq.sections
            sections.Add(
                        New section With {
                        .sectionNumber = item.sectionNumber,
                        .sectionLetter = item.sectionLetter,
                        .scoringGroup = item.scoringGroup,
                        .winners = item.winners,
                        .scoringMethodID = item.scoringMethodID
                        }
            )
        Next

        ' Create an initialize object
        Dim sInitRequest As SessionInitializerRequest = New SessionInitializerRequest() With {
                .clubNumber = cSIReq.clubNumber,
                .verificationCode = cSIReq.verificationCode,
                .internalid = cSIReq.internalid,
                .sections = sections,
                .players = players,
                .handrecords = handrecords,
                .boardAnalysis = boardanalysis,
                .movements = movements
            }
        ' The only method that logs the Success flag of its reply before wrapping it.
        Dim result = _client.InitializeSessionAsync(sInitRequest).Result
        Logger.Debug("CRCW: Initialize rslt: " & result.Success.ToString())
        Return New ComSessionInitializerResult(result)
    End Function

    ''' <summary>
    ''' Carries only the session identifiers: club number, verification code and internal id.
    ''' </summary>
    Public Function FinishSession(cSFReq As ComSessionFinisherRequest) As ComSessionFinisherResult
        If _client Is Nothing Then
            InitializeRestClient(EndPoint, timeOutInSeconds)
        End If

        Logger.Debug("CRCW: Entering FinishSession")
        Dim sfRequest As SessionFinisherRequest = New SessionFinisherRequest() With {
                .clubNumber = cSFReq.ClubNumber,
                .verificationCode = cSFReq.VerificationCode,
                .internalid = cSFReq.Internalid
        }
        Dim result = _client.FinishSessionAsync(sfRequest).Result
        Return New ComSessionFinisherResult(result)
    End Function

    ''' <summary>
    ''' Uses the same three identifiers as FinishSession and logs on both entry and exit, so a
    ''' missing "Leaving" line shows that the blocking call did not return.
    ''' </summary>
    Public Function RetrieveSession(cSRReq As ComSessionRetrievalRequest) As ComSessionRetrievalResult
        If _client Is Nothing Then
            InitializeRestClient(EndPoint, timeOutInSeconds)
        End If

        Logger.Debug("CRCW: Entering RetrieveSession")
        Dim srRequest As SessionRetrievalRequest = New SessionRetrievalRequest() With {
                .clubNumber = cSRReq.clubNumber,
                .verificationCode = cSRReq.verificationCode,
                .internalid = cSRReq.internalid
            }
        Dim result = _client.RetrieveSessionAsync(srRequest).Result
        Logger.Debug("CRCW: Leaving RetrieveSession")
        Return New ComSessionRetrievalResult(result)
    End Function

    ''' <summary>
    ''' Converts each COM board result into a CommunicatorTypes.boardresult carrying all sixteen
    ''' scoring fields, then sends them in one UpdateBoardResultsAsync call.
    ''' </summary>
    Public Function UpdateBoardResults(cBRUReq As ComBoardResultsUpdaterRequest) As ComBoardResultsUpdaterResult
        If _client Is Nothing Then
            InitializeRestClient(EndPoint, timeOutInSeconds)
        End If

        Logger.Debug("CRCW: Entering UpdateBoardResults")
        Dim brColl As Collection = New Collection()
        Dim result As CommunicatorTypes.BoardResultsUpdaterResult
        With cBRUReq
            ' ToList materialises the cast before the loop body runs, so any element that is not a
            ' ComBoardResult throws InvalidCastException before a single item is added or sent.
            For Each comBr In cBRUReq.boardresults.Cast(Of ComBoardResult).ToList()
                ' Only unusualScore is logged for each item.
                Logger.Debug("CRCW: comBru.unusualScore: " & comBr.unusualScore)
                brColl.Add(New CommunicatorTypes.boardresult With {
                       .scoreId = comBr.scoreId,
                       .sectionNumber = comBr.sectionNumber,
                       .pairNumber = comBr.pairNumber,
                       .direction = comBr.direction,
                       .board = comBr.board,
                       .round = comBr.round,
                       .contractLevel = comBr.contractLevel,
                       .contractTrump = comBr.contractTrump,
                       .contractDoubleRedouble = comBr.contractDoubleRedouble,
                       .tricks = comBr.tricks,
                       .declarer = comBr.declarer,
                       .leadcard = comBr.leadcard,
                       .score = comBr.score,
                       .directionPlayed = comBr.directionPlayed,
                       .result = comBr.result,
                       .unusualScore = comBr.unusualScore
                      })
            Next
            Dim brRequest As CommunicatorTypes.BoardResultsUpdaterRequest = New CommunicatorTypes.BoardResultsUpdaterRequest() With {
                .clubNumber = cBRUReq.clubNumber,
                .verificationCode = cBRUReq.verificationCode,
                .internalid = cBRUReq.internalid,
                .boardresults = brColl
            }
            ' The With block does not change which members are read; every member access names
            ' cBRUReq explicitly.
            result = _client.UpdateBoardResultsAsync(brRequest).Result
        End With

        Return New ComBoardResultsUpdaterResult(result)
    End Function

    ''' <summary>
    ''' Takes the same request type and calls the same UpdateBoardResultsAsync endpoint as
    ''' UpdateBoardResults, but fills the collection with BoardPercentage items. These carry only
    ''' section, pair, direction, board, result and unusualScore, leaving out contract, tricks, lead
    ''' and score.
    ''' </summary>
    Public Function UpdateBoardPercentages(cBRUReq As ComBoardResultsUpdaterRequest) As ComBoardResultsUpdaterResult
        If _client Is Nothing Then
            InitializeRestClient(EndPoint, timeOutInSeconds)
        End If

        Logger.Debug("CRCW: Entering UpdateBoardPercentages")
        Dim brColl As Collection = New Collection()
        Dim result As CommunicatorTypes.BoardResultsUpdaterResult
        With cBRUReq
            For Each bp In cBRUReq.boardresults
                ' Unlike UpdateBoardResults, there is no Cast here, so the elements are used as
                ' they come from cBRUReq.boardresults.
                brColl.Add(New CommunicatorTypes.BoardPercentage With {
                   .sectionNumber = bp.sectionNumber,
                   .pairNumber = bp.pairNumber,
                   .direction = bp.direction,
                   .board = bp.board,
                   .result = bp.result,
                   .unusualScore = bp.unusualScore
                  })
            Next
            Dim brRequest As CommunicatorTypes.BoardResultsUpdaterRequest = New CommunicatorTypes.BoardResultsUpdaterRequest() With {
                .clubNumber = cBRUReq.clubNumber,
                .verificationCode = cBRUReq.verificationCode,
                .internalid = cBRUReq.internalid,
                .boardresults = brColl
            }
            result = _client.UpdateBoardResultsAsync(brRequest).Result
        End With

        Return New ComBoardResultsUpdaterResult(result)
    End Function

    ''' <summary>
    ''' Copies each ranking's section, pair, direction, rank number and result into a new ranking
    ''' object, then sends them in one request.
    ''' </summary>
    Public Function UpdateSessionRankings(cSRUReq As ComSessionRankingsUpdaterRequest) As ComSessionRankingsUpdaterResult
        If _client Is Nothing Then
            InitializeRestClient(EndPoint, timeOutInSeconds)
        End If

        Logger.Debug("CRCW: Entering UpdateSessionRankings")
        Dim rColl As Collection = New Collection()
        Dim result As CommunicatorTypes.SessionRankingsUpdaterResult
        With cSRUReq
            For Each item In cSRUReq.rankings
                rColl.Add(New CommunicatorTypes.ranking With {
                               .sectionNumber = item.sectionNumber,
                               .pairNumber = item.pairNumber,
                               .direction = item.direction,
                               .rankNumber = item.rankNumber,
                               .result = item.result
                              })
            Next
            Dim sRankingsRequest As CommunicatorTypes.SessionRankingsUpdaterRequest = New CommunicatorTypes.SessionRankingsUpdaterRequest() With {
                .clubNumber = cSRUReq.clubNumber,
                .verificationCode = cSRUReq.verificationCode,
                .internalid = cSRUReq.internalid,
                .rankings = rColl}
            result = _client.UpdateSessionRankingsAsync(sRankingsRequest).Result
        End With

        Return New ComSessionRankingsUpdaterResult(result)
    End Function

    ''' <summary>
    ''' Each TD call is copied as section, round, table and time; the reply is wrapped as
    ''' ComTdCallsResult.
    ''' </summary>
    Public Function UpdateTdCalls(cTCReq As ComTdCallsRequest) As ComTdCallsResult
        If _client Is Nothing Then
            InitializeRestClient(EndPoint, timeOutInSeconds)
        End If

        Logger.Debug("CRCW: Entering UpdateTdCalls")
        Dim tdColl As Collection = New Collection()
        Dim result As CommunicatorTypes.TdCallResult
        With cTCReq
            For Each item In cTCReq.tdCalls
                tdColl.Add(New CommunicatorTypes.tdcall With {
                               .sectionNumber = item.sectionNumber,
                               .round = item.round,
                               .table = item.table,
                               .time = item.time
                              })
            Next
            Dim tdCallRequest As CommunicatorTypes.TdCallRequest = New CommunicatorTypes.TdCallRequest() With {
                .clubNumber = cTCReq.clubNumber,
                .verificationCode = cTCReq.verificationCode,
                .internalid = cTCReq.internalid,
                .tdCalls = tdColl}
            result = _client.UpdateTdCallsAsync(tdCallRequest).Result
        End With
        Return New ComTdCallsResult(result)
    End Function

    ''' <summary>
    ''' The debugger steps over this method. It reads its parameters, not the properties, because
    ''' the parameter endpoint hides the Endpoint property inside the method. It returns a boxed
    ''' Boolean: True once the client is built and its timeout is set, and False if either step
    ''' throws. On False, _client keeps whatever it held before, or a new client with its own
    ''' default timeout if only the timeout assignment failed. It is the only place _client is
    ''' assigned, so calling it directly is how a changed Endpoint or timeout reaches the client.
    ''' </summary>
    <DebuggerStepThrough>
    Public Function InitializeRestClient(endpoint As String, timeOutInSeconds As Integer) As Object
        Logger.Debug("CRCW: Initializing the RestClient")
        Try
            _client = New CommunicatorNetDll.ApiClient(endpoint)
            _client.TimeOutInSeconds = timeOutInSeconds
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Touches only the Trace and Debug levels on each rule, leaving Info and higher as configured.
    ''' </summary>
    Public Sub Reconfigure(Logging As Boolean)
        For Each rule In LogManager.Configuration.LoggingRules
            If Logging Then
                rule.EnableLoggingForLevel(NLog.LogLevel.Trace)
                rule.EnableLoggingForLevel(NLog.LogLevel.Debug)
            Else
                rule.DisableLoggingForLevel(NLog.LogLevel.Trace)
                rule.DisableLoggingForLevel(NLog.LogLevel.Debug)
            End If
        Next
        ' Without this call, loggers already created, including the shared Logger, would keep
        ' their cached level settings.
        LogManager.ReconfigExistingLoggers()
    End Sub

    ''' <summary>
    ''' The delay value is passed straight to SlowResponseAsync; if the reply takes longer than the
    ''' client timeout, the failure surfaces through .Result.
    ''' </summary>
    Public Function SlowResponse(Optional responseTime As Single = 10) As Object
        If _client Is Nothing Then
            InitializeRestClient(EndPoint, timeOutInSeconds)
        End If
        Logger.Debug("CRCW: Entering SlowResponse with " & responseTime.ToString() & " secs.")
        Return New ComSlowResponseResult(_client.SlowResponseAsync(responseTime).Result)
    End Function

    ''' <summary>
    ''' Sends only the club number and verification code; no entry log is written.
    ''' </summary>
    Public Function GetOnlineSessions(request As ComGetOnlineSessionsRequest) As ComGetOnlineSessionsResult
        If _client Is Nothing Then
            InitializeRestClient(Me.Endpoint, Me.TimeOutInSeconds)
        End If
        Dim getSessionsRequest As CommunicatorTypes.RetrieveOnlineSessionsRequest = New RetrieveOnlineSessionsRequest() With {
                .clubNumber = request.ClubNumber,
                .verificationCode = request.VerificationCode
        }
        Dim result = Me._client.GetOnlineSessionsAsync(getSessionsRequest).Result
        Return New ComGetOnlineSessionsResult(result)
    End Function

    ''' <summary>
    ''' resultQueue is forwarded unchanged alongside the session identifiers.
    ''' </summary>
    Public Function GetOnlineBoardResults(request As ComSessionRetrieveBoardResultsRequest) As ComSessionBoardResultsRetrievalResponse
        If _client Is Nothing Then
            InitializeRestClient(Endpoint, TimeOutInSeconds)
        End If

        Dim getBoardResultsRequest = New CommunicatorTypes.SessionBoardResultsRetrievalRequest() With {
            .clubNumber = request.clubNumber,
            .internalid = request.internalid,
            .verificationCode = request.verificationCode,
            .resultQueue = request.resultQueue
        }
        Dim result As CommunicatorTypes.SessionBoardResultsRetrievalResult = _client.GetOnlineBoardResultsAsync(getBoardResultsRequest).Result
        Return New ComSessionBoardResultsRetrievalResponse(result)
    End Function

    ''' <summary>
    ''' players and boardResults are assigned as they are, not rebuilt item by item as
    ''' InitializeSession does.
    ''' </summary>
    Public Function GetOnlineData(request As ComSessionRetrieveOnlinaDataRequest) As ComSessionRetrieveOnlineDataResponse
        If _client Is Nothing Then
            InitializeRestClient(Endpoint, TimeOutInSeconds)
        End If

        Dim getOnlineDataRequest = New CommunicatorTypes.SessionOnlineDataRetrievalRequest() With {
            .clubNumber = request.clubNumber,
            .internalid = request.internalid,
            .verificationCode = request.verificationCode,
            .players = request.players,
            .boardResults = request.boardResults
        }
        Dim result As CommunicatorTypes.SessionOnlineDataRetrievalResult = _client.RetrieveOnlineDataAsync(getOnlineDataRequest).Result
        Return New ComSessionRetrieveOnlineDataResponse(result)
    End Function

    ''' <summary>
    ''' The client is initialised before the null check, so a Nothing request still creates the
    ''' client and then throws ArgumentNullException. The declared return type is Object, which COM
    ''' callers receive as a variant.
    ''' </summary>
    Public Function InitializeOnlineSession(request As ComInitializeOnlineSessionRequest) As Object
        If _client Is Nothing Then
            InitializeRestClient(Endpoint, TimeOutInSeconds)
        End If

        If request Is Nothing Then
            Throw New ArgumentNullException("request")
        End If
        ' The sections come from the request's own GetSections, not from a copy loop in this
        ' class.
        Dim initOnlineEventRequest As New SessionInitializeOnlineEventRequest() With {
            .clubNumber = request.ClubNumber,
            .internalid = request.InternalId,
            .onlineEventGuid = request.OnlineEventGuid,
            .verificationCode = request.VerificationCode,
            .sections = request.GetSections()
        }
        Dim result As CommunicationResult = _client.InitializeOnlineEventAsync(initOnlineEventRequest).Result

        Return New ComInitializeOnlineSessionResult(result)
    End Function

    ''' <summary>
    ''' Replaces the whole NLog configuration with one file target and one rule, discarding any
    ''' targets and rules loaded before. The new rule starts at Trace, so Debug output is on until
    ''' Logging is next set to False. For a folder D, the file name becomes D combined with
    ''' ${shortdate}.log, so NLog starts a new file each day.
    ''' </summary>
    Private Sub ChangeNLogLocation(newPath As String)
        Dim config As New NLog.Config.LoggingConfiguration()
        Dim fileTarget As New NLog.Targets.FileTarget() With {
            .Name = "f",
            .FileName = IO.Path.Combine(newPath, "${shortdate}.log"),
            .Layout = "${longdate} ${uppercase:${level}} ${message}"
        }
        ' Rules for mapping loggers to targets
        Dim rule1 As New NLog.Config.LoggingRule("*", NLog.LogLevel.Trace, fileTarget)
        ' Apply config
        config.AddTarget("file", fileTarget)
        config.LoggingRules.Add(rule1)

        ' Assigning Configuration makes NLog apply the new rule to existing loggers as well.
        NLog.LogManager.Configuration = config
        ' Logged after the switch, so this line is the first entry written to the new location.
        Logger.Debug("CRCW: LoggingPath changed to " & newPath)
    End Sub
End Class
