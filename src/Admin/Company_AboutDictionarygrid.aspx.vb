' The grid of an "about" entry's dictionary rows, run by its add page with Server.Execute.
Partial Public Class Company_AboutDictionarygrid
    Inherits AspNetMaker9_Travel_System_Centralized

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Page_Main runs only after the grid object and the connection both exist.
        Company_AboutDictionary_grid = New cCompany_AboutDictionary_grid(Me)
        Conn = New cConnection()
        Company_AboutDictionary_grid.Page_Main()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Conn is Nothing if Page_Load never reached the line that opens it.
        If Conn IsNot Nothing Then Conn.Dispose()
    End Sub
End Class

Partial Public Class AspNetMaker9_Travel_System_Centralized
    Public Class cCompany_AboutDictionary_grid
        Inherits cGrid

        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' An existing Company_AboutDictionary table object on the page is reused. A new one is
            ' made only when none is set.
            If APage.Company_AboutDictionary Is Nothing Then APage.Company_AboutDictionary = New cCompany_AboutDictionary(Me)
            With APage.Company_AboutDictionary
                ' AboutID is the key field for the grid's rows. The two field lists differ:
                ' Description is only in the first, which holds LanguageID, Title and Description.
                Init(APage, APage.Company_AboutDictionary, .AboutID, { .LanguageID, .Title, .Description}, { .LanguageID, .Title})
            End With
        End Sub
    End Class
End Class
