''' <summary>
''' The rules that need no server.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub QueueSettersRefuseValuesOutsideTheirLists()
        Dim boardResultsRequest As New ComSessionRetrieveBoardResultsRequest With {.resultQueue = "new"}
        ' Each refused value throws ArgumentOutOfRangeException and keeps the earlier value.
        ' resultQueue refuses none, which the online-data queues accept.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() boardResultsRequest.resultQueue = "none")
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() boardResultsRequest.resultQueue = Nothing)
        Assert.Equal("new", boardResultsRequest.resultQueue)

        Dim comRequest As New ComSessionRetrieveOnlinaDataRequest With {.players = "none", .boardResults = "all"}
        ' Values outside the list, such as some and the empty string, are refused.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() comRequest.players = "some")
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() comRequest.boardResults = "")
        Assert.Equal("none", comRequest.players)

        Dim request As New SessionOnlineDataRetrievalRequest With {.players = "new", .boardResults = "none"}
        ' Uppercase ALL is refused.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() request.players = "ALL")
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() request.boardResults = Nothing)
        Assert.Equal("none", request.boardResults)
    End Sub

    <Fact>
    Public Sub AnUnreachableServerGivesAnExternalError()
        ' Nothing listens on this port, so each call fails to connect and must come back as one
        ' External error, not an exception.
        Dim wrapper As New ComRestClientWrapper With {.Endpoint = LocalEndpoint()}
        Dim alive = wrapper.IsSessionAlive(New ComIsSessionAliveRequest With {.clubNumber = "1001", .verificationCode = "x"})
        Assert.False(alive.Success)
        Assert.StartsWith("External error", alive.Errors.Single())
        Dim session = wrapper.RetrieveSession(New ComSessionRetrievalRequest With {.internalid = "s"})
        Assert.False(session.Success)
        Assert.StartsWith("External error", session.Errors.Single())
    End Sub

    <Fact>
    Public Sub InitializeOnlineSessionRefusesNothing()
        Dim wrapper As New ComRestClientWrapper With {.Endpoint = LocalEndpoint()}
        ' A Nothing request is refused with a thrown ArgumentNullException rather than an error
        ' result.
        Assert.Throws(Of ArgumentNullException)(Function() wrapper.InitializeOnlineSession(Nothing))
    End Sub
End Class
