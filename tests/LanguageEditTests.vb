''' <summary>
''' Edits language rows 1 and 2 of the shared database through the language edit page and reads them
''' back by query. The first test saves a change and checks who edited and when. The second shows
''' that a blank name is refused and that a key with no row is sent to the list.
''' </summary>
<Collection("Site")>
Public Class LanguageEditTests
    Private ReadOnly Site As Site

    Public Sub New(site As Site)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub TheEditIsSavedWithTheEditorAndTime()
        Dim browser As HttpClient = Site.SignedIn(followRedirects:=False)
        Assert.Contains("value=""English""", browser.GetStringAsync("zLanguageedit.aspx?LanguageID=1").Result)
        Dim answer As HttpResponseMessage = browser.PostAsync("zLanguageedit.aspx?LanguageID=1",
            Site.Form("a_edit", "U", "x_LanguageID", "1", "x_LanguageName", "English (UK)", "x_LanguageCode", "en-GB", "x_Description", "", "x_LanguageIcon", "gb.png")).Result
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        Assert.EndsWith("zLanguagelist.aspx", answer.Headers.Location.OriginalString)
        ' Description was posted empty; IFNULL keeps the concatenation from becoming NULL whether
        ' it was stored as NULL or as empty text.
        Assert.Equal("English (UK)|en-GB||gb.png|1", Site.Query("SELECT LanguageName || '|' || LanguageCode || '|' || IFNULL(Description, '') || '|' || LanguageIcon || '|' || UserID_Edit FROM Language WHERE LanguageID = 1"))
        ' Date_Edit must fall between five minutes before and one minute after the test's own
        ' clock, which leaves room for the post's duration and small clock differences.
        Assert.InRange(DateTime.Parse(Site.Query("SELECT Date_Edit FROM Language WHERE LanguageID = 1")), DateTime.Now.AddMinutes(-5), DateTime.Now.AddMinutes(1))
    End Sub

    <Fact>
    Public Sub AnEmptyNameIsRefusedAndAMissingRowGoesToTheList()
        Dim browser As HttpClient = Site.SignedIn(followRedirects:=False)
        Dim answer As HttpResponseMessage = browser.PostAsync("zLanguageedit.aspx?LanguageID=2",
            Site.Form("a_edit", "U", "x_LanguageID", "2", "x_LanguageName", " ", "x_LanguageCode", "xx")).Result
        Assert.Equal(HttpStatusCode.OK, answer.StatusCode)
        Assert.Contains("Please enter required field - Language Name", answer.Content.ReadAsStringAsync().Result)
        ' The refused edit leaves row 2 with its original values.
        Assert.Equal("Arabic|ar", Site.Query("SELECT LanguageName || '|' || LanguageCode FROM Language WHERE LanguageID = 2"))
        answer = browser.GetAsync("zLanguageedit.aspx?LanguageID=99").Result
        Assert.EndsWith("zLanguagelist.aspx", answer.Headers.Location.OriginalString)
        ' The text is looked for on the next page this same client opens, row 2's edit page, so
        ' this check has to come after the request for the missing key.
        Assert.Contains("No records found", browser.GetStringAsync("zLanguageedit.aspx?LanguageID=2").Result)
    End Sub
End Class
