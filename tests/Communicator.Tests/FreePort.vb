Module FreePort
    ''' <summary>
    ''' An endpoint on this machine where nothing listens yet.
    ''' </summary>
    Function LocalEndpoint() As String
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return $"http://127.0.0.1:{port}"
    End Function
End Module
