''' <summary>
''' Drives the Company About add page through a signed-in client that does not follow redirects, so
''' each test can read either the redirect target or the page shown again. Stored rows are then
''' checked by direct queries on the database that the Site fixture shares with every class in its
''' collection, which is why each test finds its rows by a title no other test posts. AboutForm
''' supplies the common fields, and each test adds its own.
''' </summary>
<Collection("Site")>
Public Class CompanyAboutAddTests
    Private ReadOnly Site As Site

    Public Sub New(site As Site)
        Me.Site = site
    End Sub

    ''' <summary>
    ''' Application IDs 1 and 2 go as two fields with the same name and are expected back stored as
    ''' "1,2". Any pairs in more are appended after the fixed ones.
    ''' </summary>
    Private Shared Function AboutForm(title As String, sort As String, ParamArray more As String()) As FormUrlEncodedContent
        Return Site.Form({"a_add", "A", "x_CompanyID", "1", "x_Title_Unused", title, "x_Sort", sort, "x_Show", "1", "x_ApplicationIDs", "1", "x_ApplicationIDs", "2"}.Concat(more).ToArray())
    End Function

    <Fact>
    Public Sub AnEntryIsAddedWithThePaidApplicationsOfTheCompany()
        Dim browser As HttpClient = Site.SignedIn(followRedirects:=False)
        Dim page As String = browser.GetStringAsync("Company_Aboutadd.aspx").Result
        ' The page must offer Flights and Hotels as labelled choices, and must not offer Umrah.
        Assert.Contains(">Flights</label>", page)
        Assert.Contains(">Hotels</label>", page)
        Assert.DoesNotContain(">Umrah</label>", page)
        Dim answer As HttpResponseMessage = browser.PostAsync("Company_Aboutadd.aspx", AboutForm("Our story", "2")).Result
        Assert.EndsWith("Company_Aboutlist.aspx", answer.Headers.Location.OriginalString)
        ' The fields are joined with '|' so that one scalar query checks them all. In SQLite, ||
        ' with a NULL yields NULL, so a single missing field makes the whole result empty. The
        ' last value, UserID_Add, is expected to be 1.
        Assert.Equal("1|2|1|1,2|1", Site.Query("SELECT CompanyID || '|' || Sort || '|' || Show || '|' || ApplicationIDs || '|' || UserID_Add FROM Company_About WHERE Title_Unused = 'Our story'"))
        ' A "0" for Show, the value of its No option, is stored as false
        browser.PostAsync("Company_Aboutadd.aspx", Site.Form("a_add", "A", "x_CompanyID", "1", "x_Title_Unused", "Hidden story", "x_Sort", "3", "x_Show", "0", "x_ApplicationIDs", "1")).Wait()
        Assert.Equal("0", Site.Query("SELECT Show FROM Company_About WHERE Title_Unused = 'Hidden story'"))
    End Sub

    <Fact>
    Public Sub AnEntryIsAddedWithItsDictionaryRows()
        Dim browser As HttpClient = Site.SignedIn(followRedirects:=False)
        Assert.Contains("name=""x2_Title""", browser.GetStringAsync("Company_Aboutadd.aspx?showdetail=Company_AboutDictionary").Result)
        Dim answer As HttpResponseMessage = browser.PostAsync("Company_Aboutadd.aspx", AboutForm("Vision", "1",
            "key_count", "2", "x1_LanguageID", "1", "x1_Title", "Vision", "x1_Description", "Where we go", "x2_LanguageID", "2", "x2_Title", "رؤية", "x2_Description", "")).Result
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        Dim id As String = Site.Query("SELECT AboutID FROM Company_About WHERE Title_Unused = 'Vision'")
        Assert.Equal("1:Vision:Where we go,2:رؤية:", Site.Query("SELECT GROUP_CONCAT(LanguageID || ':' || Title || ':' || IFNULL(Description, '')) FROM (SELECT * FROM Company_AboutDictionary WHERE AboutID = " & id & " ORDER BY LanguageID)"))
    End Sub

    <Fact>
    Public Sub AnEmptyTitleAndASortThatIsNotANumberAreRefused()
        Dim browser As HttpClient = Site.SignedIn(followRedirects:=False)
        Dim page As String = browser.PostAsync("Company_Aboutadd.aspx", AboutForm("", "abc")).Result.Content.ReadAsStringAsync().Result
        Assert.Contains("Please enter required field - Title<br />Incorrect integer - Sort", page)
        ' A refused post stores nothing, so no row may hold the text sort.
        Assert.Equal("0", Site.Query("SELECT COUNT(*) FROM Company_About WHERE Sort = 'abc'"))
    End Sub
End Class
