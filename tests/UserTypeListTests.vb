Imports System.Text.RegularExpressions

<Collection("Site")>
Public Class UserTypeListTests
    Private ReadOnly Site As Site

    Public Sub New(site As Site)
        Me.Site = site
        ' The 45 rows are seeded only when the table is empty, because the fixture is shared
        ' across the collection. The zero-padded names Type 01 to Type 45 sort the same as text
        ' and as numbers, which the sort test relies on.
        If Site.Query("SELECT COUNT(*) FROM UserType") = "0" Then
            For i As Integer = 1 To 45
                Site.Query("INSERT INTO UserType (UserTypeName, Sort, Show) VALUES ('Type " & i.ToString("00") & "', " & i & ", 1)")
            Next
        End If
    End Sub

    Private Shared Function Names(page As String) As String()
        ' The list renders each record name in a bare div. An empty result means no rows were
        ' shown.
        Return Regex.Matches(page, "<div>(Type \d\d)</div>").Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    <Fact>
    Public Sub PagesAndPageSize()
        Dim browser As HttpClient = Site.SignedIn()
        Dim page As String = browser.GetStringAsync("UserTypelist.aspx").Result
        Assert.Equal(20, Names(page).Length)
        ' With 20 rows per page, 45 records split into pages of 20, 20 and 5. Page 3 covers
        ' records 41 to 45, and its previous link starts at record 21.
        Assert.Contains("Records&nbsp;1&nbsp;to&nbsp;20&nbsp;of&nbsp;45", page)
        page = browser.GetStringAsync("UserTypelist.aspx?pageno=3").Result
        Assert.Equal(5, Names(page).Length)
        Assert.Contains("Records&nbsp;41&nbsp;to&nbsp;45&nbsp;of&nbsp;45", page)
        Assert.Contains("href=""UserTypelist.aspx?start=21""><img src=""aspximages/prev.gif""", page)
        page = browser.GetStringAsync("UserTypelist.aspx?t=UserType&RecPerPage=50").Result
        Assert.Equal(45, Names(page).Length)
        Assert.Contains("<option value=""50"" selected=""selected"">", page)
        ' Print export lists all 45 rows without the pager form or edit links.
        page = browser.GetStringAsync("UserTypelist.aspx?export=print").Result
        Assert.Equal(45, Names(page).Length)
        Assert.DoesNotContain("ewpagerform", page)
        Assert.DoesNotContain("UserTypeedit.aspx", page)
    End Sub

    <Fact>
    Public Sub SortsByAColumnBothWaysAndKeepsIt()
        Dim browser As HttpClient = Site.SignedIn()
        Dim page As String = browser.GetStringAsync("UserTypelist.aspx?order=UserTypeName&ordertype=DESC").Result
        Assert.Equal("Type 45", Names(page)(0))
        Assert.Contains("sortdown.gif", page)
        Assert.Contains("ew_Sort(event,'UserTypelist.aspx?order=UserTypeName&ordertype=ASC',1);", page)
        ' A request with no order parameter still puts Type 45 first, so the chosen sort carries
        ' over to later requests. Naming the column without ordertype sorts ascending.
        Assert.Equal("Type 45", Names(browser.GetStringAsync("UserTypelist.aspx").Result)(0))
        Assert.Equal("Type 01", Names(browser.GetStringAsync("UserTypelist.aspx?order=UserTypeName").Result)(0))
    End Sub

    <Fact>
    Public Sub PermissionsComeFromTheUsersLevel()
        ' The agent user with type 7 is added only if missing, so repeated runs leave a single
        ' row.
        Site.Query("INSERT INTO Users (UserName, Password, FullName, UserTypeID) SELECT 'agent', 'secret', 'Agent', 7 WHERE NOT EXISTS (SELECT 1 FROM Users WHERE UserName = 'agent')")
        Dim browser As HttpClient = Site.Client(followRedirects:=False)
        browser.PostAsync("login.aspx", Site.Form("username", "agent", "password", "secret")).Wait()
        Dim page As String = browser.GetStringAsync("UserTypelist.aspx").Result
        Assert.Contains("You do not have permission to access this page", page)
        Assert.Empty(Names(page))
        ' Without any permission, requesting the add page redirects to the HomeSection list
        ' instead of showing a form.
        Assert.EndsWith("HomeSectionlist.aspx", browser.GetAsync("HomeSectionadd.aspx").Result.Headers.Location.OriginalString)
        ' Permission 8 on UserType for type 7 lets the list show its first page of 20 rows, but
        ' the page still offers no add link.
        Site.Query("INSERT OR REPLACE INTO UserTypePermissions (UserTypeID, TableName, Permission) VALUES (7, 'UserType', 8)")
        page = browser.GetStringAsync("UserTypelist.aspx").Result
        Assert.Equal(20, Names(page).Length)
        Assert.DoesNotContain("UserTypeadd.aspx", page)
    End Sub
End Class
