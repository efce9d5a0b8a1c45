''' <summary>
''' Checks sign-in through clients that do not follow redirects, so each redirect target and status
''' can be read directly.
''' </summary>
<Collection("Site")>
Public Class SignInTests
    Private ReadOnly Site As Site

    Public Sub New(site As Site)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub APageSendsToLoginAndTheAdministratorComesBack()
        Dim browser As HttpClient = Site.Client(followRedirects:=False)
        Dim answer As HttpResponseMessage = browser.GetAsync("zLanguageedit.aspx?LanguageID=1").Result
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        ' The login redirect is an absolute path under /Admin.
        Assert.EndsWith("/Admin/login.aspx", answer.Headers.Location.OriginalString)
        answer = browser.PostAsync("login.aspx", Site.Form("username", "admin", "password", "admin")).Result
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        ' After a good sign-in, the site sends the client back to the page it first asked for,
        ' query string included.
        Assert.EndsWith("/Admin/zLanguageedit.aspx?LanguageID=1", answer.Headers.Location.OriginalString)
        answer = browser.GetAsync("zLanguageedit.aspx?LanguageID=1").Result
        Assert.Equal(HttpStatusCode.OK, answer.StatusCode)
    End Sub

    <Fact>
    Public Sub AWrongOrEmptyEntryIsRefused()
        Dim browser As HttpClient = Site.Client(followRedirects:=False)
        Dim page As String = browser.PostAsync("login.aspx", Site.Form("username", "admin", "password", "wrong")).Result.Content.ReadAsStringAsync().Result
        Assert.Contains("Incorrect user name or password", page)
        ' An empty password gets the required-field message instead of the wrong-password one.
        page = browser.PostAsync("login.aspx", Site.Form("username", "admin", "password", "")).Result.Content.ReadAsStringAsync().Result
        Assert.Contains("Please enter required field - Password", page)
        Dim answer As HttpResponseMessage = browser.GetAsync("zLanguageedit.aspx?LanguageID=1").Result
        ' Neither failed attempt signed the client in, so the protected page still redirects to
        ' login.
        Assert.EndsWith("/Admin/login.aspx", answer.Headers.Location.OriginalString)
    End Sub
End Class
