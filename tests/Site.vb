' The shared fixture: starts the site with start.sh on free ports, with a fresh database in a
' folder of its own, and stops it after the tests.
Imports System.Net.Sockets

Public Class Site
    Implements IDisposable
    Public ReadOnly BaseUrl As String
    Private ReadOnly RunDir As String = Path.Combine(Path.GetTempPath(), "site-tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Server As Process

    Public Sub New()
        Dim root As String = AppContext.BaseDirectory
        While Not File.Exists(Path.Combine(root, "start.sh"))
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        End While
        Dim info As New ProcessStartInfo(Path.Combine(root, "start.sh")) With {.RedirectStandardOutput = True, .UseShellExecute = False}
        Dim httpPort As Integer = FreePort()
        info.Environment("HTTP_PORT") = httpPort.ToString()
        info.Environment("FASTCGI_PORT") = FreePort().ToString()
        info.Environment("SQL_PORT") = FreePort().ToString()
        info.Environment("RUN_DIR") = RunDir
        info.Environment("NO_BUILD") = "1"
        Server = Process.Start(info)
        Dim line As String = Server.StandardOutput.ReadLine()
        If line Is Nothing OrElse Not line.StartsWith("The site runs at") Then
            Throw New InvalidOperationException("The site did not start: " & line)
        End If
        BaseUrl = "http://127.0.0.1:" & httpPort & "/Admin/"
    End Sub

    Private Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    ' A browser of its own: a cookie jar, and redirects followed or not.
    Public Function Client(Optional followRedirects As Boolean = True) As HttpClient
        Dim handler As New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = followRedirects}
        Return New HttpClient(handler) With {.BaseAddress = New Uri(BaseUrl)}
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", "-TERM " & Server.Id).WaitForExit()
        Server.WaitForExit(30000)
        Directory.Delete(RunDir, True)
    End Sub
End Class

<CollectionDefinition("Site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of Site)
End Class
