''' <summary>
''' Posts the home section add page as multipart forms, once with a photo and once without one, then
''' checks the stored row, the uploaded bytes and the refusal messages.
''' </summary>
<Collection("Site")>
Public Class HomeSectionAddTests
    Private ReadOnly Site As Site

    Public Sub New(site As Site)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub ASectionIsAddedWithItsPhoto()
        Dim browser As HttpClient = Site.SignedIn(followRedirects:=False)
        Dim photo As String = "section-" & Guid.NewGuid().ToString("N") & ".jpg"
        ' Only Show_AR and Special_EN are sent, each as 1. Show_EN and Special_AR are absent, and
        ' the row is expected to hold 0 for both.
        Dim answer As HttpResponseMessage = browser.PostAsync("HomeSectionadd.aspx", Site.MultipartForm("x_Photo", photo, {7, 8, 9},
            "a_add", "A", "x_Position", "top", "x_Title_AR", "قسم", "x_Title_EN", "Offers", "x_LinkAR", "/ar/offers", "x_Sort_AR", "3", "x_Sort_EN", "4", "x_Show_AR", "1", "x_Special_EN", "1")).Result
        Assert.Equal(HttpStatusCode.Found, answer.StatusCode)
        Assert.EndsWith("HomeSectionlist.aspx", answer.Headers.Location.OriginalString)
        Assert.Equal("قسم|/ar/offers|3|4|1|0|0|1|1|" & photo, Site.Query("SELECT Title_AR || '|' || LinkAR || '|' || Sort_AR || '|' || Sort_EN || '|' || Show_AR || '|' || Show_EN || '|' || Special_AR || '|' || Special_EN || '|' || UserID_Add || '|' || Photo FROM HomeSection WHERE Title_EN = 'Offers'"))
        ' The photo lands in the uploads folder under the site root, outside the run folder that
        ' Dispose deletes, so the test removes it.
        Dim stored As String = Path.Combine(Site.Root, "src", "uploads", photo)
        Assert.Equal(New Byte() {7, 8, 9}, File.ReadAllBytes(stored))
        File.Delete(stored)
    End Sub

    <Fact>
    Public Sub AnEmptyTitleAndASortThatIsNotANumberAreRefused()
        Dim browser As HttpClient = Site.SignedIn(followRedirects:=False)
        Dim page As String = browser.PostAsync("HomeSectionadd.aspx", Site.MultipartForm("x_Photo", "", {},
            "a_add", "A", "x_Title_AR", "", "x_Title_EN", "Refused", "x_LinkAR", "/ar", "x_Sort_AR", "x", "x_Sort_EN", "1")).Result.Content.ReadAsStringAsync().Result
        Assert.Contains("Please enter required field - Title AR<br />Incorrect integer - Sort AR", page)
        ' A refused form is shown again with the posted values, so the English title is still in
        ' its field.
        Assert.Contains("value=""Refused""", page)
        Assert.Equal("0", Site.Query("SELECT COUNT(*) FROM HomeSection WHERE Title_EN = 'Refused'"))
    End Sub
End Class
