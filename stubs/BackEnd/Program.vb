' A stand-in for the club's online back end, which can't be had here. It starts BackEndServer on
' the prefix given as the first argument and waits; the second argument is the delay in seconds of
' session/slowresponse when the call asks for no responseTime.
Module Program
    Sub Main(args As String())
        Dim prefix = If(args.Length > 0, args(0), "http://127.0.0.1:5080/")
        Dim delay = If(args.Length > 1, Double.Parse(args(1), CultureInfo.InvariantCulture), 3)
        Dim server = New BackEndServer(prefix, delay)
        server.Start()
        Console.WriteLine($"Back-end stand-in listening on {prefix}")
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
