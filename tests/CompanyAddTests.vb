Imports System.Text.RegularExpressions

''' <summary>
''' Joining the Site collection gives this class the one running site and database that it shares
''' with the other test classes.
''' </summary>
<Collection("Site")>
Public Class CompanyAddTests
    Private ReadOnly Site As Site

    Public Sub New(site As Site)
        Me.Site = site
    End Sub

    ''' <summary>
    ''' Returns plain name, value pairs rather than content, so a test can change a field in place:
    ''' it finds the name with Array.IndexOf and writes at the next index. a_CompanyLogo starts as 3
    ''' here, while the copy below sets it to 1 and sends no file.
    ''' </summary>
    Private Shared Function CompanyForm(name As String, ParamArray more As String()) As String()
        Return {"a_add", "A", "a_CompanyLogo", "3", "x_Name_Unused", name, "x_CompanyCode", "C1", "x_AgentID", "1", "x_CountryID", "1", "x_CityID", "2", "x_CurrencyID", "1", "x_Show_The_Travel_System_Website", "1"}.Concat(more).ToArray()
    End Function

    <Fact>
    Public Sub ACompanyIsAddedWithItsLogo()
        Dim browser As HttpClient = Site.SignedIn(followRedirects:=False)
        ' A unique file name keeps this upload apart from other tests and earlier runs, because it
        ' is written under the site root and not in the temporary run folder.
        Dim logo As String = "logo-" & Guid.NewGuid().ToString("N") & ".png"
        Dim answer As HttpResponseMessage = browser.PostAsync("Companyadd.aspx", Site.MultipartForm("x_CompanyLogo", logo, {4, 5}, CompanyForm("Nile Travel"))).Result
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        Assert.EndsWith("Companylist.aspx", answer.Headers.Location.OriginalString)
        Assert.Equal("C1|1|1|2|1|1|1|" & logo, Site.Query("SELECT CompanyCode || '|' || AgentID || '|' || CountryID || '|' || CityID || '|' || CurrencyID || '|' || Show_The_Travel_System_Website || '|' || UserID_Add || '|' || CompanyLogo FROM Company WHERE Name_Unused = 'Nile Travel'"))
        ' The uploads folder lies under Root, which the fixture's Dispose does not delete, so the
        ' test removes the file itself.
        Dim stored As String = Path.Combine(Site.Root, "src", "uploads", logo)
        Assert.Equal(New Byte() {4, 5}, File.ReadAllBytes(stored))
        File.Delete(stored)
        ' A "0", the value of a yes/no field's No option, is stored as false
        Dim form As String() = CompanyForm("Quiet Travel", "x_BestOffers_OfferActivation", "0", "x_UmrahPrice_OfferActivation", "0", "x_Special_The_Travel_System_Website", "0")
        ' The base form already carries this field with 1, so the value is overwritten rather than
        ' sent a second time.
        form(Array.IndexOf(form, "x_Show_The_Travel_System_Website") + 1) = "0"
        Assert.Equal(HttpStatusCode.Found, browser.PostAsync("Companyadd.aspx", Site.MultipartForm("x_CompanyLogo", logo, {6}, form)).Result.StatusCode)
        Assert.Equal("0|0|0|0", Site.Query("SELECT BestOffers_OfferActivation || '|' || UmrahPrice_OfferActivation || '|' || Show_The_Travel_System_Website || '|' || Special_The_Travel_System_Website FROM Company WHERE Name_Unused = 'Quiet Travel'"))
        ' The second post reused the same logo name, so the same path was written again and has to
        ' be removed again.
        File.Delete(stored)
    End Sub

    <Fact>
    Public Sub ACompanyIsAddedWithItsDictionaryRows()
        Dim browser As HttpClient = Site.SignedIn(followRedirects:=False)
        Dim page As String = browser.GetStringAsync("Companyadd.aspx?showdetail=CompanyDictionary").Result
        Assert.Contains("name=""x2_Name""", page)
        Dim answer As HttpResponseMessage = browser.PostAsync("Companyadd.aspx?showdetail=CompanyDictionary", Site.MultipartForm("x_CompanyLogo", "d.png", {1}, CompanyForm("Delta Travel",
            "key_count", "3", "x1_LanguageID", "1", "x1_Name", "Delta Travel", "x2_LanguageID", "2", "x2_Name", "دلتا", "x3_LanguageID", "", "x3_Name", ""))).Result
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        Dim id As String = Site.Query("SELECT CompanyID FROM Company WHERE Name_Unused = 'Delta Travel'")
        ' The inner ORDER BY gives GROUP_CONCAT its LanguageID order, 1 then 2.
        Assert.Equal("1:Delta Travel,2:دلتا", Site.Query("SELECT GROUP_CONCAT(LanguageID || ':' || Name) FROM (SELECT * FROM CompanyDictionary WHERE CompanyID = " & id & " ORDER BY LanguageID)"))
        ' A copy starts from the company's rows and keeps its logo
        page = browser.GetStringAsync("Companyadd.aspx?CompanyID=" & id & "&showdetail=CompanyDictionary").Result
        Assert.Contains("value=""دلتا""", page)
        Dim form As String() = CompanyForm("Delta Copy", "key_count", "1", "x1_LanguageID", "2", "x1_Name", "نسخة")
        ' 1 replaces the 3 for a_CompanyLogo. With an empty file name, MultipartForm adds no file
        ' part at all.
        form(Array.IndexOf(form, "a_CompanyLogo") + 1) = "1"
        Assert.Equal(HttpStatusCode.Found, browser.PostAsync("Companyadd.aspx?showdetail=CompanyDictionary", Site.MultipartForm("x_CompanyLogo", "", {}, form)).Result.StatusCode)
        ' The copy's CompanyLogo must equal the source company's, and its single dictionary row
        ' carries the posted Arabic name.
        Assert.Equal(Site.Query("SELECT CompanyLogo FROM Company WHERE CompanyID = " & id) & "|نسخة", Site.Query("SELECT CompanyLogo || '|' || Name FROM Company JOIN CompanyDictionary USING (CompanyID) WHERE Name_Unused = 'Delta Copy'"))
        ' A dictionary row without its language is refused with the company, which is not added
        page = browser.PostAsync("Companyadd.aspx?showdetail=CompanyDictionary", Site.MultipartForm("x_CompanyLogo", "d.png", {1}, CompanyForm("Omega Travel",
            "key_count", "1", "x1_LanguageID", "", "x1_Name", "Omega"))).Result.Content.ReadAsStringAsync().Result
        Assert.Contains("Please enter required field - Language", page)
        Assert.Equal("0", Site.Query("SELECT COUNT(*) FROM Company WHERE Name_Unused = 'Omega Travel'"))
    End Sub

    <Fact>
    Public Sub TheCitiesOfACountryAreLookedUp()
        Dim browser As HttpClient = Site.SignedIn()
        Dim page As String = browser.GetStringAsync("Companyadd.aspx").Result
        ' The hidden s_x_CityID field holds a value of hex digits, which the test posts back to
        ' ewlookup.aspx unchanged.
        Dim sql As String = Regex.Match(page, "name=""s_x_CityID"" id=""s_x_CityID"" value=""([0-9a-f]+)""").Groups(1).Value
        Dim answer As String = browser.PostAsync("ewlookup.aspx", Site.Form("s", sql, "f", "1", "lft", "1")).Result.Content.ReadAsStringAsync().Result
        ' Cities come as [ID, name] pairs, and the expected order puts ID 2 before ID 1.
        Assert.Equal("[[""2"",""Alexandria""],[""1"",""Cairo""]]", answer)
        ' A new client without a sign-in cookie gets 403 for the same lookup, whereas pages
        ' redirect to login.
        Assert.Equal(HttpStatusCode.Forbidden, Site.Client().PostAsync("ewlookup.aspx", Site.Form("s", sql, "f", "1", "lft", "1")).Result.StatusCode)
    End Sub

    <Fact>
    Public Sub AnEmptyRequiredFieldIsRefused()
        Dim browser As HttpClient = Site.SignedIn(followRedirects:=False)
        Dim form As String() = CompanyForm("")
        ' Name and City are emptied and no logo file is sent, so three required-field messages
        ' must appear, joined by <br /> in this order.
        form(Array.IndexOf(form, "x_CityID") + 1) = ""
        Dim page As String = browser.PostAsync("Companyadd.aspx", Site.MultipartForm("x_CompanyLogo", "", {}, form)).Result.Content.ReadAsStringAsync().Result
        Assert.Contains("Please enter required field - Name<br />Please enter required field - City<br />Please enter required field - Company Logo", page)
    End Sub
End Class
