' The shared fixture: starts the site with start.sh on free ports, with a fresh database in a
' folder of its own, and stops it after the tests.
Imports System.Net.Sockets

Public Class Site
    Implements IDisposable
    Public ReadOnly BaseUrl As String
    Public ReadOnly DatabaseFile As String
    Public ReadOnly Root As String
    Private ReadOnly RunDir As String = Path.Combine(Path.GetTempPath(), "site-tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Server As Process

    Public Sub New()
        Root = AppContext.BaseDirectory
        While Not File.Exists(Path.Combine(Root, "start.sh"))
            Root = Path.GetDirectoryName(Root.TrimEnd("/"c))
        End While
        Dim info As New ProcessStartInfo(Path.Combine(Root, "start.sh")) With {.RedirectStandardOutput = True, .UseShellExecute = False}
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
        DatabaseFile = Path.Combine(RunDir, "TravelSystem.db")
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

    ' A browser signed in as the administrator
    Public Function SignedIn(Optional followRedirects As Boolean = True) As HttpClient
        Dim browser As HttpClient = Client(followRedirects)
        Dim answer As HttpResponseMessage = browser.PostAsync("login.aspx", Form("username", "admin", "password", "admin")).Result
        Assert.Equal(If(followRedirects, HttpStatusCode.OK, HttpStatusCode.Found), answer.StatusCode)
        Return browser
    End Function

    ' A posted form from name, value pairs
    Public Shared Function Form(ParamArray nameValues As String()) As FormUrlEncodedContent
        Dim fields As New List(Of KeyValuePair(Of String, String))
        For i As Integer = 0 To nameValues.Length - 1 Step 2
            fields.Add(New KeyValuePair(Of String, String)(nameValues(i), nameValues(i + 1)))
        Next
        Return New FormUrlEncodedContent(fields)
    End Function

    ' A posted multipart form from name, value pairs, with one file unless its name is empty
    Public Shared Function MultipartForm(fileField As String, fileName As String, fileContent As Byte(), ParamArray nameValues As String()) As MultipartFormDataContent
        Dim content As New MultipartFormDataContent()
        For i As Integer = 0 To nameValues.Length - 1 Step 2
            content.Add(New StringContent(nameValues(i + 1)), nameValues(i))
        Next
        If fileName <> "" Then content.Add(New ByteArrayContent(fileContent), fileField, fileName)
        Return content
    End Function

    ' The first value of a query on the site's database, as text
    Public Function Query(sql As String) As String
        Using conn As New SqliteConnection("Data Source=" & DatabaseFile)
            conn.Open()
            Using cmd As SqliteCommand = conn.CreateCommand()
                cmd.CommandText = sql
                Return Convert.ToString(cmd.ExecuteScalar())
            End Using
        End Using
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
