''' <summary>
''' Checks the wrapper's file logging and setLogLevel, both of which act on NLog's process-wide
''' configuration. Classes in the NLog collection run with parallelization disabled, so other tests
''' cannot disturb that configuration meanwhile. The first test toggles Logging and LoggingPath and
''' reads the written file back after flushing. The second installs its own LoggingConfiguration and
''' checks which rules setLogLevel changes.
''' </summary>
<CollectionDefinition("NLog", DisableParallelization:=True)>
Public Class NLogCollection
End Class

''' <summary>
''' NLog's configuration is global, so these run apart from the other tests.
''' </summary>
<Collection("NLog")>
Public Class LoggingTests

    <Fact>
    Public Sub LoggingAndLoggingPath()
        ' A fresh temp folder ending in a separator, so the file search below finds only this
        ' run's log.
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Dim wrapper As New ComRestClientWrapper With {.Endpoint = LocalEndpoint()}
        wrapper.Logging = True
        wrapper.LoggingPath = folder
        ' Nothing listens on this endpoint, but the test expects the entry to be logged anyway,
        ' with the club number in parentheses.
        wrapper.IsSessionAlive(New ComIsSessionAliveRequest With {.clubNumber = "logged-on"})
        wrapper.Logging = False
        wrapper.IsSessionAlive(New ComIsSessionAliveRequest With {.clubNumber = "logged-off"})
        LogManager.Flush()
        Dim log = File.ReadAllText(Directory.GetFiles(folder, "*.log").Single())
        Assert.Contains("DEBUG CRCW: Entering IsSessionAlive (logged-on)", log)
        Assert.DoesNotContain("logged-off", log)

        ' The same folder without its trailing separator, plus -bare. The test expects the wrapper
        ' to accept this form and log the change there.
        Dim bareFolder = folder.TrimEnd(Path.DirectorySeparatorChar) & "-bare"
        wrapper.Logging = True
        wrapper.LoggingPath = bareFolder
        LogManager.Flush()
        Assert.Contains("LoggingPath changed", File.ReadAllText(Directory.GetFiles(bareFolder, "*.log").Single()))
    End Sub

    <Fact>
    Public Sub SetLogLevelEnablesTheLevelOnMatchingRules()
        Dim config As New LoggingConfiguration()
        Dim communicatorRule As New LoggingRule("*", LogLevel.Error, New NullTarget("communicator-file"))
        Dim otherRule As New LoggingRule("*", LogLevel.Error, New NullTarget("other-file"))
        config.LoggingRules.Add(communicatorRule)
        config.LoggingRules.Add(otherRule)
        LogManager.Configuration = config
        Dim existing = LogManager.GetLogger("existing")

        ' The second argument selects rules by target name: both ^communicator and communicator
        ' pick communicator-file only. A logger made before the call must still see the new
        ' levels.
        Call New ApiClient("unused").setLogLevel(LogLevel.Debug, "^communicator")
        Assert.True(existing.IsDebugEnabled)
        Call New RestClientWrapper().setLogLevel(LogLevel.Trace, "communicator")
        Assert.True(existing.IsTraceEnabled)
        Assert.True(communicatorRule.IsLoggingEnabledForLevel(LogLevel.Debug))
        Assert.True(communicatorRule.IsLoggingEnabledForLevel(LogLevel.Trace))
        Assert.False(otherRule.IsLoggingEnabledForLevel(LogLevel.Debug))
        Assert.False(otherRule.IsLoggingEnabledForLevel(LogLevel.Trace))
        Assert.True(otherRule.IsLoggingEnabledForLevel(LogLevel.Error))
    End Sub
End Class
