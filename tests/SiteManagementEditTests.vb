''' <summary>
''' Tests the site management edit page by posting multipart forms through a signed-in client from
''' the shared Site fixture, then reading the row back with Site.Query. Both tests edit the row with
''' ID 1. Each test builds its form from Fields plus its own Arabic caption and a_Photo value.
''' </summary>
<Collection("Site")>
Public Class SiteManagementEditTests
    Private ReadOnly Site As Site
    ''' <summary>
    ''' Names and values alternate. a_edit U and x_ID 1 target row 1. Caption AR and a_Photo are
    ''' left out so each test can add its own.
    ''' </summary>
    Private Shared ReadOnly Fields As String() = {"a_edit", "U", "x_ID", "1", "x_TitleAR", "عنوان", "x_TitleEN", "Title", "x_CaptionEN", "Caption",
        "x_URLTitleAR", "u", "x_BrowserTitleAR", "b", "x_MetaKeywordAR", "k", "x_MetaDescriptionAR", "m", "x_SortAR", "4", "x_SortEN", "5"}

    Public Sub New(site As Site)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub TheEditKeepsThenReplacesThePhoto()
        ' Redirects are not followed, so a successful save shows up as the 302 Found response
        ' itself.
        Dim browser As HttpClient = Site.SignedIn(followRedirects:=False)
        ' The file part is empty and a_Photo is 1. The query then expects the photo to stay
        ' site.jpg, SortAR to be the posted 4, and UserID_Edit to be 1.
        Dim answer As HttpResponseMessage = browser.PostAsync("SiteManagementedit.aspx", Site.MultipartForm("x_Photo", "", {}, Fields.Concat({"x_CaptionAR", "Kept", "a_Photo", "1"}).ToArray())).Result
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        Assert.Equal("Title|Kept|site.jpg|4|1", Site.Query("SELECT TitleEN || '|' || CaptionAR || '|' || Photo || '|' || SortAR || '|' || UserID_Edit FROM SiteManagement WHERE ID = 1"))
        ' A random file name keeps this run's upload apart from any file already in the uploads
        ' folder.
        Dim photo As String = "photo-" & Guid.NewGuid().ToString("N") & ".png"
        ' a_Photo 3 with a named three-byte file replaces the stored photo name and writes the
        ' bytes.
        answer = browser.PostAsync("SiteManagementedit.aspx", Site.MultipartForm("x_Photo", photo, {1, 2, 3}, Fields.Concat({"x_CaptionAR", "Replaced", "a_Photo", "3"}).ToArray())).Result
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        Assert.Equal("Replaced|" & photo, Site.Query("SELECT CaptionAR || '|' || Photo FROM SiteManagement WHERE ID = 1"))
        ' The upload is expected under src/uploads below the site root. The test deletes it at the
        ' end.
        Dim stored As String = Path.Combine(Site.Root, "src", "uploads", photo)
        Assert.Equal(New Byte() {1, 2, 3}, File.ReadAllBytes(stored))
        Assert.Contains("href=""/uploads/" & photo & """", browser.GetStringAsync("SiteManagementedit.aspx?ID=1").Result)
        File.Delete(stored)
    End Sub

    <Fact>
    Public Sub AnEmptyRequiredFieldOrAWrongSortIsRefused()
        Dim browser As HttpClient = Site.SignedIn(followRedirects:=False)
        Dim form As String() = Fields.Concat({"x_CaptionAR", "", "a_Photo", "1"}).ToArray()
        form(Array.IndexOf(form, "x_SortAR") + 1) = "x"
        Dim page As String = browser.PostAsync("SiteManagementedit.aspx", Site.MultipartForm("x_Photo", "", {}, form)).Result.Content.ReadAsStringAsync().Result
        Assert.Contains("Please enter required field - Caption AR<br />Incorrect integer - Sort AR", page)
        Assert.NotEqual("x", Site.Query("SELECT CAST(SortAR AS TEXT) FROM SiteManagement WHERE ID = 1"))
    End Sub
End Class
