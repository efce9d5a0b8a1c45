' The base of every page of the site: the objects a page and its page object share, the page
' object base class, and the shared ew_* functions the pages call.

Partial Public Class AspNetMaker9_Travel_System_Centralized
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState ' every page keeps the sign-in and messages in session

    Public Const EW_PROJECT_NAME As String = "Travel_System_Centralized"
    Public Const EW_ROWTYPE_VIEW As Integer = 1
    Public Const EW_ROWTYPE_ADD As Integer = 2
    Public Const EW_ROWTYPE_EDIT As Integer = 3
    Public Const EW_ROWTYPE_SEARCH As Integer = 4
    Public Const EW_ROWTYPE_AGGREGATEINIT As Integer = 6

    Public Language As cLanguage
    Public Security As cAdvancedSecurity
    Public Conn As cConnection
    Public ObjForm As cFormObj

    ' Working values of the views that list a field's options
    Public selwrk As String
    Public emptywrk As Boolean
    Public alwrk As ArrayList
    Public odwrk As OrderedDictionary
    Public armultiwrk As String()
    Public sSqlWrk As String
    Public sWhereWrk As String

    ' Table objects, shared by the page and its page objects
    Public zLanguage As czLanguage
    Public Users As cUsers
    Public SiteManagement As cSiteManagement
    Public Company_About As cCompany_About
    Public FlightCompany As cFlightCompany
    Public UserType As cUserType
    Public HomeSection As cHomeSection
    Public Company As cCompany
    Public CompanyDictionary As cCompanyDictionary
    Public CompanyDictionary_grid As cCompanyDictionary_grid
    Public Company_AboutDictionary As cCompany_AboutDictionary
    Public Company_AboutDictionary_grid As cCompany_AboutDictionary_grid

    ' The current page object, table and form error: one of each per request.
    Public Shared Property CurrentPage As AspNetMakerPage
        Get
            Return HttpContext.Current.Items("EW_CurrentPage")
        End Get
        Set(value As AspNetMakerPage)
            HttpContext.Current.Items("EW_CurrentPage") = value
        End Set
    End Property

    Public Shared Property CurrentTable As cTable
        Get
            Return HttpContext.Current.Items("EW_CurrentTable")
        End Get
        Set(value As cTable)
            HttpContext.Current.Items("EW_CurrentTable") = value
        End Set
    End Property

    Public Shared Property gsFormError As String
        Get
            Return Convert.ToString(HttpContext.Current.Items("EW_FormError"))
        End Get
        Set(value As String)
            HttpContext.Current.Items("EW_FormError") = value
        End Set
    End Property

    ' Global page loading and unloaded events
    Public Sub Page_Loading()
    End Sub

    Public Sub Page_Unloaded()
    End Sub

    ' The signed-in user's ID, and the parent user ID (the user's company)
    Public Shared Function CurrentUserID() As Object
        Return ew_Session(EW_PROJECT_NAME & "_UserID")
    End Function

    Public Shared Function CurrentParentUserID() As String
        Return Convert.ToString(ew_Session(EW_PROJECT_NAME & "_ParentUserID"))
    End Function

    '
    ' The page objects' base: the page that holds it, and the page's shared objects.
    '
    Public Class AspNetMakerPage
        Protected m_ParentPage As AspNetMaker9_Travel_System_Centralized
        Protected m_Page As AspNetMakerPage
        Protected m_PageID As String
        Protected m_PageObjName As String
        Protected m_PageObjTypeName As String
        Protected m_TableName As String
        Protected m_Table As cTable

        Public ReadOnly Property ParentPage As AspNetMaker9_Travel_System_Centralized
            Get
                Return m_ParentPage
            End Get
        End Property

        Public ReadOnly Property PageID As String
            Get
                Return m_PageID
            End Get
        End Property

        Public ReadOnly Property PageObjName As String
            Get
                Return m_PageObjName
            End Get
        End Property

        Public ReadOnly Property TableName As String
            Get
                Return m_TableName
            End Get
        End Property

        ' The name of the page's form, such as fCompany_Aboutadd
        Public ReadOnly Property FormName As String
            Get
                Return "f" & m_TableName & m_PageID
            End Get
        End Property

        Public Property Language As cLanguage
            Get
                Return m_ParentPage.Language
            End Get
            Set(value As cLanguage)
                m_ParentPage.Language = value
            End Set
        End Property

        Public Property Security As cAdvancedSecurity
            Get
                Return m_ParentPage.Security
            End Get
            Set(value As cAdvancedSecurity)
                m_ParentPage.Security = value
            End Set
        End Property

        Public Property Conn As cConnection
            Get
                Return m_ParentPage.Conn
            End Get
            Set(value As cConnection)
                m_ParentPage.Conn = value
            End Set
        End Property

        Public Property ObjForm As cFormObj
            Get
                Return m_ParentPage.ObjForm
            End Get
            Set(value As cFormObj)
                m_ParentPage.ObjForm = value
            End Set
        End Property

        ' The messages kept in session until a page shows them: setting one appends to it
        Public Property Message As String
            Get
                Return Convert.ToString(ew_Session(EW_PROJECT_NAME & "_Message"))
            End Get
            Set(value As String)
                AddSessionMessage("_Message", value)
            End Set
        End Property

        Public Property FailureMessage As String
            Get
                Return Convert.ToString(ew_Session(EW_PROJECT_NAME & "_Failure_Message"))
            End Get
            Set(value As String)
                AddSessionMessage("_Failure_Message", value)
            End Set
        End Property

        Public Property SuccessMessage As String
            Get
                Return Convert.ToString(ew_Session(EW_PROJECT_NAME & "_Success_Message"))
            End Get
            Set(value As String)
                AddSessionMessage("_Success_Message", value)
            End Set
        End Property

        Private Sub AddSessionMessage(key As String, value As String)
            Dim msg As String = Convert.ToString(ew_Session(EW_PROJECT_NAME & key))
            ew_AddMessage(msg, value)
            ew_Session(EW_PROJECT_NAME & key) = msg
        End Sub

        ' Writes each message once, then clears it
        Public Sub ShowMessage()
            For Each kind As String() In {New String() {"_Message", "ewMessage"}, New String() {"_Success_Message", "ewSuccessMessage"}, New String() {"_Failure_Message", "ewErrorMessage"}}
                Dim msg As String = Convert.ToString(ew_Session(EW_PROJECT_NAME & kind(0)))
                If ew_NotEmpty(msg) Then
                    ew_Write("<p class=""" & kind(1) & """>" & msg & "</p>")
                    ew_Session(EW_PROJECT_NAME & kind(0)) = ""
                End If
            Next
        End Sub

        Public PageHeader As String = ""
        Public PageFooter As String = ""

        ' Sends a visitor who isn't signed in to the login page, loads the user's permissions on
        ' the table, and sends a user who may not do the page's job to noPermissionUrl
        Protected Sub InitSecurity(mayDoJob As Func(Of Boolean), noPermissionUrl As String)
            Security = New cAdvancedSecurity(Me)
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If mayDoJob IsNot Nothing AndAlso Not mayDoJob() Then
                Security.SaveLastUrl()
                Page_Terminate(noPermissionUrl)
            End If
            Security.UserID_Loading()
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()
            ObjForm = New cFormObj()
            ParentPage.Page_Loading()
        End Sub

        ' Closes the connection and the table, then goes to the URL, if any
        Public Sub Page_Terminate(url As String)
            ParentPage.Page_Unloaded()
            Conn.Dispose()
            m_Table.Dispose()
            If ew_NotEmpty(url) Then
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        Public Sub ShowPageHeader()
            If ew_NotEmpty(PageHeader) Then ew_Write("<p class=""aspnetmaker"">" & PageHeader & "</p>")
        End Sub

        Public Sub ShowPageFooter()
            If ew_NotEmpty(PageFooter) Then ew_Write("<p class=""aspnetmaker"">" & PageFooter & "</p>")
        End Sub
    End Class

    '
    ' Shared functions
    '

    Public Shared Property ew_Session(name As String) As Object
        Get
            Return HttpContext.Current.Session(name)
        End Get
        Set(value As Object)
            HttpContext.Current.Session(name) = value
        End Set
    End Property

    ' Query string value
    Public Shared Function ew_Get(name As String) As String
        Return If(HttpContext.Current.Request.QueryString(name), "")
    End Function

    Public Shared Sub ew_Write(value As Object)
        HttpContext.Current.Response.Write(value)
    End Sub

    Public Shared Sub ew_End()
        HttpContext.Current.Response.End()
    End Sub

    ' No caching of the page; with a character set, the content type too.
    Public Shared Sub ew_Header(cache As Boolean, Optional charset As String = "utf-8")
        If Not cache Then
            HttpContext.Current.Response.Cache.SetCacheability(HttpCacheability.NoCache)
            HttpContext.Current.Response.Cache.SetNoStore()
        End If
        If charset <> "" Then HttpContext.Current.Response.ContentType = "text/html; charset=" & charset
    End Sub

    Public Shared Function ew_Empty(value As Object) As Boolean
        Return value Is Nothing OrElse IsDBNull(value) OrElse Convert.ToString(value).Trim() = ""
    End Function

    Public Shared Function ew_NotEmpty(value As Object) As Boolean
        Return Not ew_Empty(value)
    End Function

    Public Shared Function EW_NOT_EMPTY(value As Object) As Boolean
        Return ew_NotEmpty(value)
    End Function

    ' Appends a message to another, a line break between them
    Public Shared Sub ew_AddMessage(ByRef msg As String, msgtoadd As String)
        If msgtoadd = "" Then Return
        If msg <> "" Then msg &= "<br />"
        msg &= msgtoadd
    End Sub

    Public Shared Function ew_CurrentPage() As String
        Return ew_GetPageName(HttpContext.Current.Request.ServerVariables("SCRIPT_NAME"))
    End Function

    Public Shared Function ew_GetPageName(url As String) As String
        If url Is Nothing Then Return ""
        Dim q As Integer = url.IndexOf("?"c)
        If q >= 0 Then url = url.Substring(0, q)
        Return url.Substring(url.LastIndexOf("/"c) + 1)
    End Function

    Public Shared Function ew_HtmlEncode(value As Object) As String
        Return HttpUtility.HtmlEncode(Convert.ToString(value))
    End Function

    Public Shared Function ew_UrlEncode(value As Object) As String
        Return HttpUtility.UrlEncode(Convert.ToString(value))
    End Function

    ' A value placed in a JavaScript string between double quotes
    Public Shared Function ew_JsEncode2(value As Object) As String
        Return Convert.ToString(value).Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

    ' A value placed in SQL between single quotes, or as a number
    Public Shared Function ew_AdjustSql(value As Object) As String
        Return Convert.ToString(value).Trim().Replace("'", "''")
    End Function

    Public Shared Function ew_IsArrayList(value As Object) As Boolean
        Return TypeOf value Is ArrayList
    End Function

    ' What stands between two options of a value shown
    Public Shared Function ew_ViewOptionSeparator(index As Integer) As String
        Return ", "
    End Function

    ' The table around a list of options in repeatCount columns: part 1 opens an option's cell
    ' (and its row, and the table), part 2 closes them; lastIndex is the last option's index
    Public Shared Function ew_RepeatColumnTable(lastIndex As Integer, index As Integer, repeatCount As Integer, part As Integer) As String
        If part = 1 Then Return If(index = 0, "<table class=""" & EW_ITEM_TABLE_CLASS & """>", "") & If(index Mod repeatCount = 0, "<tr>", "") & "<td>"
        Return "</td>" & If(index Mod repeatCount = repeatCount - 1 OrElse index = lastIndex, "</tr>", "") & If(index = lastIndex, "</table>", "")
    End Function

    ' The classes of an option list's table, and of the hidden template of its options
    Public Const EW_ITEM_TABLE_CLASS As String = "ewItemTable"
    Public Const EW_TEMPLATE_CLASS As String = "ewTemplate"

    Public Shared Function ew_ClientValidate() As Boolean
        Return EW_CLIENT_VALIDATE
    End Function

    Public Shared Function ew_BtnCaption(caption As String) As String
        Return caption
    End Function

    Public Shared Function ew_CurrentDateTime() As DateTime
        Return DateTime.Now
    End Function

    Public Shared Function ew_SameStr(v1 As Object, v2 As Object) As Boolean
        Return String.Equals(Convert.ToString(v1).Trim(), Convert.ToString(v2).Trim())
    End Function

    Public Shared Function ew_SameText(v1 As Object, v2 As Object) As Boolean
        Return String.Equals(Convert.ToString(v1).Trim(), Convert.ToString(v2).Trim(), StringComparison.OrdinalIgnoreCase)
    End Function

    ' Dates: format 11 is yyyy/mm/dd hh:mm:ss
    Public Shared Function ew_FormatDateTime(value As Object, namedFormat As Integer) As Object
        If ew_Empty(value) OrElse Not IsDate(value) Then Return value
        Dim d As DateTime = Convert.ToDateTime(value)
        Select Case namedFormat
            Case 11 : Return d.ToString("yyyy/MM/dd HH:mm:ss", CultureInfo.InvariantCulture)
            Case Else : Return d.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
        End Select
    End Function

    ' A date as typed in the named format back to a value the database takes
    Public Shared Function ew_UnformatDateTime(value As Object, namedFormat As Integer) As Object
        If ew_Empty(value) Then Return value
        Dim d As DateTime
        If DateTime.TryParse(Convert.ToString(value).Trim(), CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then
            Return d.ToString("yyyy/MM/dd HH:mm:ss", CultureInfo.InvariantCulture)
        End If
        Return value
    End Function
End Class
