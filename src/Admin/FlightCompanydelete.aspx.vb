' The page that deletes flight companies: it shows the rows of the keys asked for, then deletes them.
Partial Public Class FlightCompanydelete
    Inherits AspNetMaker9_Travel_System_Centralized
    Public FlightCompany_delete As cFlightCompany_delete

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The page object is built and set as CurrentPage, then Page_Init runs before the header
        ' is written, and Page_Main does the work.
        FlightCompany_delete = New cFlightCompany_delete(Me)
        CurrentPage = FlightCompany_delete
        FlightCompany_delete.Page_Init()
        Response.Buffer = True
        ew_Header(False)
        FlightCompany_delete.Page_Main()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Page_Load may stop before creating the page object, so Dispose runs only when one
        ' exists.
        If FlightCompany_delete IsNot Nothing Then FlightCompany_delete.Dispose()
    End Sub

    Public Class cFlightCompany_delete
        Inherits cDeletePage

        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' An existing FlightCompany table object on the parent page is reused; a new one is
            ' made only when it is missing.
            If APage.FlightCompany Is Nothing Then APage.FlightCompany = New cFlightCompany(Me)
            Init(APage, APage.FlightCompany)
        End Sub
    End Class
End Class
