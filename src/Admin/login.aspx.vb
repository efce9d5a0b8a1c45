' The sign-in page: the user name and password are checked with Security.ValidateUser; on success
' the user goes back to the address first asked for.
Partial Public Class login
    Inherits AspNetMaker9_Travel_System_Centralized
    Public login_page As clogin

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        login_page = New clogin(Me)
        CurrentPage = login_page
        Response.Buffer = True
        ew_Header(False)
        login_page.Page_Main()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If login_page IsNot Nothing Then login_page.Dispose()
    End Sub

    Public Class clogin
        Inherits AspNetMakerPage
        Implements System.IDisposable
        ''' <summary>
        ''' Holds the posted name after a post; it stays empty otherwise.
        ''' </summary>
        Public Username As String = ""

        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "login"
            m_PageObjName = "login_page"
            m_PageObjTypeName = "clogin"
            ' Language and Conn are reused if already set, but Security is always made new.
            If Me.Language Is Nothing Then Me.Language = New cLanguage(Me)
            If Me.Conn Is Nothing Then Me.Conn = New cConnection()
            Me.Security = New cAdvancedSecurity(Me)
        End Sub

        Public Sub Page_Main()
            ' A GET only shows the form; the checks below run only on a post.
            If HttpContext.Current.Request.HttpMethod <> "POST" Then Return
            Username = Convert.ToString(HttpContext.Current.Request.Form("username"))
            Dim password As String = Convert.ToString(HttpContext.Current.Request.Form("password"))
            ' The checks run in order, so only the first problem is reported: an empty name, then
            ' an empty password, then a failed ValidateUser.
            If ew_Empty(Username) Then
                FailureMessage = Language.Phrase("EnterRequiredField") & " - " & Language.Phrase("UserName")
            ElseIf ew_Empty(password) Then
                FailureMessage = Language.Phrase("EnterRequiredField") & " - " & Language.Phrase("Password")
            ElseIf Security.ValidateUser(Username, password) Then
                ' LastUrl is read before Dispose closes the connection. Page_Unload disposes
                ' again, and closing a connection that is already closed does nothing.
                Dim url As String = Security.LastUrl
                Dispose()
                ' Redirect with its default setting ends the response.
                HttpContext.Current.Response.Redirect(url)
            Else
                FailureMessage = Language.Phrase("InvalidUidPwd")
            End If
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Me.Conn IsNot Nothing Then Me.Conn.Dispose()
        End Sub
    End Class
End Class
