' The page that deletes company "about" entries: it shows the rows of the keys asked for, then deletes them.
Partial Public Class Company_Aboutdelete
    Inherits AspNetMaker9_Travel_System_Centralized
    Public Company_About_delete As cCompany_About_delete

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Company_About_delete = New cCompany_About_delete(Me)
        ' CurrentPage is set before Page_Init, so code reached from Page_Init already sees this
        ' page object.
        CurrentPage = Company_About_delete
        Company_About_delete.Page_Init()
        ' Buffering is turned on before ew_Header and Page_Main write any output.
        Response.Buffer = True
        ew_Header(False)
        Company_About_delete.Page_Main()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Company_About_delete is Nothing if Page_Load failed before creating it.
        If Company_About_delete IsNot Nothing Then Company_About_delete.Dispose()
    End Sub

    Public Class cCompany_About_delete
        Inherits cDeletePage

        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' An existing Company_About table object on the page is reused. A new one is made only
            ' when none is set.
            If APage.Company_About Is Nothing Then APage.Company_About = New cCompany_About(Me)
            Init(APage, APage.Company_About)
        End Sub
    End Class
End Class
