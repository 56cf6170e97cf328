Imports System.Net

''' <summary>
''' The site stand-in (stubs/SiteStub) serving a temporary copy of stubs/site; UseProxy sends every
''' web request of the program through it, as http_proxy does at a start.
''' </summary>
Friend Module TestSite
    Friend ReadOnly Port As Integer = FreePort()
    Friend ReadOnly Root As String = Start()

    Private Function Start() As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        My.Computer.FileSystem.CopyDirectory(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/site"), folder)
        Dim arguments() As String = {folder, Port.ToString}
        Dim server As New Threading.Thread(Sub() SiteStub.SiteStub.Main(arguments))
        server.IsBackground = True
        server.Start()
        Do
            Try
                Using client As New Sockets.TcpClient("127.0.0.1", Port)
                End Using
                Exit Do
            Catch ex As Sockets.SocketException
                Threading.Thread.Sleep(50)
            End Try
        Loop
        Return folder
    End Function

    Friend Sub UseProxy(ByVal proxyPort As Integer)
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", proxyPort)
    End Sub

    ''' <summary>
    ''' Sends every web request to a proxy that takes the connection and never answers, so each
    ''' request waits until the returned listener is stopped.
    ''' </summary>
    Friend Function UseSilentProxy() As Sockets.TcpListener
        UseSilentProxy = New Sockets.TcpListener(IPAddress.Loopback, 0)
        UseSilentProxy.Start()
        UseProxy(CType(UseSilentProxy.LocalEndpoint, IPEndPoint).Port)
    End Function

    Private Function FreePort() As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    ''' <summary>
    ''' The file the stand-in answers url with.
    ''' </summary>
    Friend Function Served(ByVal url As String) As String
        Dim address As New Uri(url)
        Return Root & "/" & address.Host & address.AbsolutePath
    End Function
End Module
