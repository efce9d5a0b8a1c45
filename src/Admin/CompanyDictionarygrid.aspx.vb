' The grid of a company's dictionary rows, run by the company add page with Server.Execute.
Partial Public Class CompanyDictionarygrid
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' The grid object is built first, then the connection is opened, and only then does Page_Main
    ''' run.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        CompanyDictionary_grid = New cCompanyDictionary_grid(Me)
        Conn = New cConnection()
        CompanyDictionary_grid.Page_Main()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Conn is Nothing if Page_Load never reached the line that opens it.
        If Conn IsNot Nothing Then Conn.Dispose()
    End Sub
End Class

Partial Public Class AspNetMaker9_Travel_System_Centralized
    Public Class cCompanyDictionary_grid
        Inherits cGrid

        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' An existing CompanyDictionary table object on the page is reused. A new one is made
            ' only when none is set.
            If APage.CompanyDictionary Is Nothing Then APage.CompanyDictionary = New cCompanyDictionary(Me)
            With APage.CompanyDictionary
                ' CompanyID is passed as the key field for the grid's rows. Both field lists here
                ' hold LanguageID and Name.
                Init(APage, APage.CompanyDictionary, .CompanyID, { .LanguageID, .Name}, { .LanguageID, .Name})
            End With
        End Sub
    End Class
End Class
