Imports System.Data.SqlClient

Partial Public Class zLanguageedit
    Inherits AspNetMaker9_Travel_System_Centralized
    Public zLanguage_edit As czLanguage_edit

    ''' <summary>
    ''' Page_Init may redirect to the login or list page, which ends the request before Page_Main
    ''' runs.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        zLanguage_edit = New czLanguage_edit(Me)
        CurrentPage = zLanguage_edit
        zLanguage_edit.Page_Init()
        Response.Buffer = True
        ew_Header(False)
        zLanguage_edit.Page_Main()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If zLanguage_edit IsNot Nothing Then
            zLanguage_edit.Dispose()
        End If
    End Sub
End Class
