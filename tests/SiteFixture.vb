''' <summary>
''' Starts the site with serve.sh, as a user does, on ports of its own, and stops it afterwards.
''' </summary>
Public Class SiteFixture
    Implements IDisposable

    ''' <summary>
    ''' The folder that holds serve.sh, which the tests also read stub files from.
    ''' </summary>
    Public ReadOnly Root As String
    Public ReadOnly BaseUrl As String
    Public ReadOnly Http As New HttpClient
    Private ReadOnly pServe As Process

    Public Sub New()
        Root = AppContext.BaseDirectory
        ' Walks up one folder at a time from the test build output until it finds serve.sh.
        Do Until IO.File.Exists(IO.Path.Combine(Root, "serve.sh"))
            Root = IO.Path.GetDirectoryName(Root)
        Loop
        ' Takes two separate free ports: this one for HTTP as PORT, and a second one passed as
        ' FCGI_PORT.
        Dim port As Integer = FreePort()
        BaseUrl = String.Format("http://127.0.0.1:{0}/", port)
        Dim psi As New ProcessStartInfo("bash", "serve.sh") With {.WorkingDirectory = Root}
        psi.Environment("PORT") = port.ToString
        psi.Environment("FCGI_PORT") = FreePort().ToString
        pServe = Process.Start(psi)

        ' Polls the page once a second for up to five minutes. While the site starts, connection
        ' failures come out of .Result as AggregateException and are ignored.
        Dim deadline As Date = Now.AddMinutes(5)
        Do
            Threading.Thread.Sleep(1000)
            If pServe.HasExited Then Throw New Exception("serve.sh ended with " & pServe.ExitCode)
            Try
                If Http.GetAsync(BaseUrl & "partner_welbevio_provioning.aspx?profile=1").Result.IsSuccessStatusCode Then Exit Do
            Catch ex As AggregateException
            End Try
        Loop Until Now > deadline
    End Sub

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the system choose an unused loopback port; the listener is stopped so that
        ' serve.sh can bind to it.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
    End Function

    Public Function GetText(Path As String) As String
        Return Http.GetStringAsync(BaseUrl & Path).Result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Sends SIGTERM to serve.sh, then waits up to 30 seconds for it to exit.
        Process.Start("kill", "-TERM " & pServe.Id).WaitForExit()
        pServe.WaitForExit(30000)
    End Sub
End Class

''' <summary>
''' All three test classes marked "site" share this one fixture, so the server starts once for all
''' of them.
''' </summary>
<CollectionDefinition("site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SiteFixture)
End Class
