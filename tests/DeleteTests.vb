''' <summary>
''' Exercises the two delete pages on rows the tests insert themselves straight into the shared
''' database. A post with only the keys shows the rows for confirmation. A post that also carries
''' a_delete D removes them and redirects to the list, and a key that matches no row also ends at
''' the list.
''' </summary>
<Collection("Site")>
Public Class DeleteTests
    Private ReadOnly Site As Site

    Public Sub New(site As Site)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub TwoCompanyAboutEntriesAreShownThenDeleted()
        ' Query opens a new connection on every call, so last_insert_rowid must be read in the
        ' same call as the INSERT. ExecuteScalar then returns the SELECT's value, the new key.
        Dim first As String = Site.Query("INSERT INTO Company_About (CompanyID, Title_Unused, Sort, Show) VALUES (1, 'First entry', 1, 1); SELECT last_insert_rowid()")
        Dim second As String = Site.Query("INSERT INTO Company_About (CompanyID, Title_Unused, Sort, Show) VALUES (1, 'Second entry', 2, 0); SELECT last_insert_rowid()")
        Dim browser As HttpClient = Site.SignedIn(followRedirects:=False)
        ' Without a_delete the page only lists the chosen rows, and both keys go as repeated key_m
        ' fields.
        Dim page As String = browser.PostAsync("Company_Aboutdelete.aspx", Site.Form("key_m", first, "key_m", second)).Result.Content.ReadAsStringAsync().Result
        Assert.Contains("<div>First entry</div>", page)
        Assert.Contains("<div>Second entry</div>", page)
        Dim answer As HttpResponseMessage = browser.PostAsync("Company_Aboutdelete.aspx", Site.Form("a_delete", "D", "key_m", first, "key_m", second)).Result
        Assert.EndsWith("Company_Aboutlist.aspx", answer.Headers.Location.OriginalString)
        Assert.Equal("0", Site.Query("SELECT COUNT(*) FROM Company_About WHERE AboutID IN (" & first & ", " & second & ")"))
    End Sub

    <Fact>
    Public Sub AFlightCompanyIsDeletedAndAKeyOfNoRowGoesToTheList()
        Dim kept As String = Site.Query("INSERT INTO FlightCompany (Name_Unsed, Show, Sort) VALUES ('Kept Air', 1, 1); SELECT last_insert_rowid()")
        Dim gone As String = Site.Query("INSERT INTO FlightCompany (Name_Unsed, Show, Sort) VALUES ('Gone Air', 1, 2); SELECT last_insert_rowid()")
        Dim browser As HttpClient = Site.SignedIn(followRedirects:=False)
        Assert.Contains("<div>Gone Air</div>", browser.GetStringAsync("FlightCompanydelete.aspx?FlightCompanyID=" & gone).Result)
        Dim answer As HttpResponseMessage = browser.PostAsync("FlightCompanydelete.aspx?FlightCompanyID=" & gone, Site.Form("a_delete", "D", "key_m", gone)).Result
        Assert.EndsWith("FlightCompanylist.aspx", answer.Headers.Location.OriginalString)
        ' The concatenation over both IDs must yield only the kept name once the other row is
        ' gone.
        Assert.Equal("Kept Air", Site.Query("SELECT GROUP_CONCAT(Name_Unsed) FROM FlightCompany WHERE FlightCompanyID IN (" & kept & ", " & gone & ")"))
        ' Opening the delete page again for the deleted key, or for a key that is not a number,
        ' redirects to the list.
        answer = browser.GetAsync("FlightCompanydelete.aspx?FlightCompanyID=" & gone).Result
        Assert.EndsWith("FlightCompanylist.aspx", answer.Headers.Location.OriginalString)
        Assert.EndsWith("FlightCompanylist.aspx", browser.GetAsync("FlightCompanydelete.aspx?FlightCompanyID=abc").Result.Headers.Location.OriginalString)
    End Sub
End Class
