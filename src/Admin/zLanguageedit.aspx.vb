' Runs the admin page that edits one record of the Language table, keyed by LanguageID. Page_Load
' builds a czLanguage_edit, calls Page_Init to check login and edit permission, then calls
' Page_Main. Page_Main picks an action code: "I" loads and shows the stored record, and a posted
' code such as "U" is validated and written back through EditRow. Page_Terminate runs the unload
' hooks, closes the connection and the table objects, and redirects when it is given a URL. User
' messages are appended to session keys and shown once by ShowMessage, so they survive a redirect
' to another page.
Imports System.Web.UI
Imports System.Data.SqlClient

Partial Public Class zLanguageedit
    Inherits AspNetMaker9_Travel_System_Centralized
    ''' <summary>
    ''' Created for each request in Page_Load and disposed in Page_Unload; stays Nothing until
    ''' Page_Load runs.
    ''' </summary>
    Public zLanguage_edit As czLanguage_edit

    ''' <summary>
    ''' Order matters: the constructor must register the page as CurrentPage before Page_Init's
    ''' security checks run. Buffering is turned on so Page_Terminate can clear any output already
    ''' written before it redirects. Page_Main is reached only if Page_Init did not redirect,
    ''' because Response.Redirect ends the request by default.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        zLanguage_edit = New czLanguage_edit(Me)
        CurrentPage = zLanguage_edit
        zLanguage_edit.Page_Init()
        Response.Buffer = True
        ew_Header(False)
        zLanguage_edit.Page_Main()
    End Sub

    ''' <summary>
    ''' Dispose calls Page_Terminate with an empty URL, so the connection and table objects are
    ''' released without a redirect.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If zLanguage_edit IsNot Nothing Then
            zLanguage_edit.Dispose()
        End If
    End Sub


    ''' <summary>
    ''' Holds all per-request state of the edit page: the shared table objects borrowed from the
    ''' parent page, the form object, the security object and scratch fields for lookups.
    ''' </summary>
    Public Class czLanguage_edit
        Inherits AspNetMaker9_Travel_System_Centralized.AspNetMakerPage
        Implements System.IDisposable

        Private RsWrk As ArrayList
        ''' <summary>
        ''' The reader and the three SQL strings are scratch state for RenderRow's user-name
        ''' lookups; each lookup overwrites them, so their values have no meaning between calls.
        ''' </summary>
        Private drWrk As System.Data.Common.DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Private arwrk As String()
        Private alwrk As ArrayList
        Private odwrk As System.Collections.Specialized.OrderedDictionary
        Private armultiwrk As String()

        ' Page header
        Public PageHeader As String = "" ' Current header

        ' Page footer
        Public PageFooter As String = "" ' Current footer

        Public DbMasterFilter As String
        Public DbDetailFilter As String

        ' Message
        Public Property Message() As String
            Get
                ' Reads the raw session text; the setter below appends to that text rather than
                ' replacing it.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ' Assigning adds the new text to whatever is already stored, so several failures
                ' in one request build up one combined message. The combined text is written back
                ' to the session until ShowMessage displays and clears it.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, v) ' Append
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

        ' Failure message
        Public Property FailureMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(ByVal v As String)
                ' Appends in the same way as Message, under a separate session key, so failure
                ' text never mixes with the plain or success messages.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(msg, v) ' Append
                ew_Session("Travel_System_Centralized_Failure_Message") = msg
            End Set
        End Property

        ' Success message
        Public Property SuccessMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(ByVal v As String)
                ' Page_Main sets this just before redirecting to ReturnUrl, so the text must live
                ' in the session to reach the next page.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, v) ' Append
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        ''' <summary>
        ''' Writes the plain, success and failure messages in that order, each in its own CSS class.
        ''' Each session key is blanked right after it is written, so a message appears only once.
        ''' </summary>
        Public Sub ShowMessage()

            ' Message
            Dim sMessage As String = Message
            ' The hook receives the text by reference before the emptiness test. If the hook
            ' empties the text, nothing is written and the session key is left as it was.
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If

            ' Success message
            Dim sSuccessMessage As String = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If

            ' Failure message
            Dim sErrorMessage As String = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        '
        ' Private functions and variables
        '

        ' Current page URL
        Public ReadOnly Property PageUrl() As String
            Get
                Dim sUrl As String
                ' The result always ends in "?" or "&", so a caller can append "name=value"
                ' directly. When tokens are on, the table token comes first, as in
                ' "page.aspx?t=<TableVar>&".
                sUrl = ew_CurrentPage() & "?"
                ' The token lets IsPageRequest tell this table's requests apart from others.
                If zLanguage.UseTokenInUrl Then sUrl += "t=" & zLanguage.TableVar & "&" ' add page token 
                Return sUrl
            End Get
        End Property

        ' Show Page Header
        Public Sub ShowPageHeader()
            ' Works on a local copy passed by reference, so the rendering hook can change what is
            ' printed without changing PageHeader itself.
            Dim sHeader As String = Me.PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
        End Sub

        ' Show Page Footer
        Public Sub ShowPageFooter()
            ' Uses the same copy-then-hook pattern as ShowPageHeader, through the
            ' Page_DataRendered hook.
            Dim sFooter As String = Me.PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
        End Sub

        ' Is a page request
        Public Function IsPageRequest() As Boolean
            ' When tokens are off, every request counts as this page's. When they are on, the
            ' request must carry a "t" value equal to TableVar.
            If zLanguage.UseTokenInUrl Then
                Dim blnPageRequest As Boolean = False
                If Me.ObjForm IsNot Nothing Then
                    ' The posted form value is checked first.
                    blnPageRequest = (zLanguage.TableVar = Me.ObjForm.GetValue("t"))
                End If
                ' A non-empty query-string "t" overrides the posted one, because it is assigned
                ' last.
                If ew_Get("t") <> "" Then
                    blnPageRequest = (zLanguage.TableVar = ew_Get("t"))
                End If
                Return blnPageRequest
            Else
                Return True
            End If
        End Function

        ' ASP.NET page object
        Public ReadOnly Property AspNetPage() As zLanguageedit
            Get
                ' m_ParentPage is stored as the base type; this cast gives access to members of
                ' the concrete page.
                Return CType(m_ParentPage, zLanguageedit)
            End Get
        End Property

        ' Language table object
        Public Property zLanguage() As AspNetMaker9_Travel_System_Centralized.czLanguage
            Get
                ' Delegates to the parent page, so every page object sharing that parent works on
                ' the same table instance and its field values.
                Return Me.ParentPage.zLanguage
            End Get
            Set(ByVal v As AspNetMaker9_Travel_System_Centralized.czLanguage)
                Me.ParentPage.zLanguage = v
            End Set
        End Property

        ' Users table object
        Public Property Users() As AspNetMaker9_Travel_System_Centralized.cUsers
            Get
                Return Me.ParentPage.Users
            End Get
            Set(ByVal v As AspNetMaker9_Travel_System_Centralized.cUsers)
                Me.ParentPage.Users = v
            End Set
        End Property

        '
        ' Page class constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' Stores the parent page and this page's identifiers. The language and table objects
            ' are created only when the parent does not already hold them, so existing instances
            ' are reused. zLanguage then becomes both this page's table and CurrentTable, and a
            ' connection is opened only if none exists yet.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "edit"
            m_PageObjName = "zLanguage_edit"
            m_PageObjTypeName = "czLanguage_edit"

            ' Initialize language object
            If Me.Language Is Nothing Then
                Me.Language = New cLanguage(Me)
            End If

            ' Initialize table objects
            If zLanguage Is Nothing Then
                zLanguage = New czLanguage(Me)
            End If
            If Users Is Nothing Then
                Users = New cUsers(Me)
            End If

            ' Table name
            m_TableName = "Language"

            ' Initialize table object
            m_Table = zLanguage
            ' Shared helpers that read CurrentTable will act on the Language table object.
            CurrentTable = zLanguage

            ' Open connection to the database
            If Me.Conn Is Nothing Then Me.Conn = New cConnection()
        End Sub

        '
        '  Page_Init
        '
        Public Sub Page_Init()

            ' Security
            Me.Security = New cAdvancedSecurity(Me)
            ' Tries automatic login first, so a user with saved credentials is not sent to the
            ' login page.
            If Not Me.Security.IsLoggedIn() Then Me.Security.AutoLogin()
            If Not Me.Security.IsLoggedIn() Then
                Me.Security.SaveLastUrl()
                ' Response.Redirect ends the request by default, so the rest of Page_Init does not
                ' run for a user who is not logged in.
                Page_Terminate("login.aspx")
            End If

            ' Table permission
            Me.Security.TablePermission_Loading()
            ' Loads the current user's rights for this page's table between the two permission
            ' hooks; CanEdit below depends on this call.
            Me.Security.LoadCurrentUserLevel(TableName)
            Me.Security.TablePermission_Loaded()
            ' Login is checked again after the permission hooks and the level load have run.
            If Not Me.Security.IsLoggedIn() Then
                Me.Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' A logged-in user without edit rights goes to the list page instead; the current URL
            ' is saved first.
            If Not Me.Security.CanEdit Then
                Me.Security.SaveLastUrl()
                Page_Terminate("zLanguagelist.aspx")
            End If

            ' User ID
            Me.Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user; the two hooks run either way.
            If Me.Security.IsLoggedIn() Then Me.Security.LoadUserID()
            Me.Security.UserID_Loaded()

            ' Create form object
            Me.ObjForm = New cFormObj()

            ' Global page loading event
            Me.ParentPage.Page_Loading()

            ' Page load event, used in current page
            Page_Load()
        End Sub

        '
        '  Class terminate
        '
        Public Sub Dispose() Implements System.IDisposable.Dispose
            ' Passing an empty URL runs the unload steps and closes resources but skips the
            ' redirect branch.
            Page_Terminate("")
        End Sub

        '
        '  Page_Terminate
        '
        Public Sub Page_Terminate(ByVal url As String)

            ' Page unload event, used in current page
            Page_Unload()

            ' Global page unloaded event
            Me.ParentPage.Page_Unloaded()
            ' url is a ByVal copy passed by reference to the hook, so the hook can change the
            ' redirect target used below without affecting the caller.
            Page_Redirecting(url)

            ' Close connection
            Me.Conn.Dispose()
            ' Both table objects are disposed here, even though the parent page holds them.
            zLanguage.Dispose()
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(url) Then
                ' Clearing discards anything buffered so far (buffering was turned on in
                ' Page_Load) before the redirect response is sent.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page main processing
        '
        Public Sub Page_Main()

            ' Load key from QueryString
            If ew_Get("LanguageID") <> "" Then
                ' The key from the query string is applied first; a posted form can still supply
                ' x_LanguageID through LoadFormValues.
                zLanguage.LanguageID.QueryStringValue = ew_Get("LanguageID")
            End If
            ' A non-empty a_edit field marks a form post, and its value becomes the action code,
            ' for example "U" for update.
            If Me.ObjForm.GetValue("a_edit") <> "" Then ' Check if instance, process form
                zLanguage.CurrentAction = Me.ObjForm.GetValue("a_edit") ' Get action
                LoadFormValues() ' Get form values
                If Not ValidateForm() Then
                    ' Clearing the action makes the Select Case below match nothing, so the posted
                    ' values are re-rendered with the validation error instead of being saved.
                    zLanguage.CurrentAction = "" ' Form error, reset action
                    Me.FailureMessage = gsFormError
                    zLanguage.EventCancelled = True
                    RestoreFormValues() ' Restore form values
                End If
            Else
                ' A plain GET gets action "I", which loads the stored record for display.
                zLanguage.CurrentAction = "I" ' Display blank record
            End If
            ' With no usable key there is nothing to edit, so the user is sent back to the list
            ' page.
            If ew_Empty(zLanguage.LanguageID.CurrentValue) Then
                Page_Terminate("zLanguagelist.aspx") ' Invalid key, exit
            End If

            ' Perform action based on action code
            Select Case zLanguage.CurrentAction
                Case "I" ' Get a record to display
                    ' A missing record sets the NoRecord failure message and leaves for the list
                    ' page; the message survives the redirect in the session.
                    If (Not LoadRow()) Then ' Load record based on key
                        Me.FailureMessage = Language.Phrase("NoRecord") ' No record found
                        Page_Terminate("zLanguagelist.aspx") ' No matching record, return to list
                    End If
                Case "U" ' Update
                    ' The flag is set before EditRow so the table object can act on it during the
                    ' update.
                    zLanguage.SendEmail = True ' Send email on update success
                    If EditRow() Then ' Update record based on key
                        Me.SuccessMessage = Language.Phrase("UpdateSuccess") ' Update success
                        ' After success the user goes back to the caller's ReturnUrl, and the
                        ' success message travels in the session.
                        Page_Terminate(zLanguage.ReturnUrl) ' Return to caller
                    Else
                        zLanguage.EventCancelled = True ' Event cancelled
                        ' On failure the user's posted values are put back so they can correct
                        ' them and resubmit.
                        RestoreFormValues() ' Restore form values if update failed
                    End If
            End Select

            ' Render the record
            zLanguage.RowType = EW_ROWTYPE_EDIT ' Render as Edit
            ' Reached for "I", for a failed "U" and after a validation error; attributes are reset
            ' before RenderRow fills them in edit mode.
            zLanguage.ResetAttrs()
            RenderRow()
        End Sub

        ' Get upload files
        Public Sub GetUploadFiles()

            ' Get upload data
            Dim index As Integer = Me.ObjForm.Index
            ' The confirm flag is read at form index 0, and the caller's index is restored
            ' afterward, so the form object's position is unchanged.
            Me.ObjForm.Index = 0
            Dim confirmPage As Boolean = ew_NotEmpty(Me.ObjForm.GetValue("a_confirm"))
            Me.ObjForm.Index = index
        End Sub

        ' Load form values
        Public Sub LoadFormValues()

            ' Load from form
            If Not zLanguage.LanguageID.FldIsDetailKey Then
                ' Each field takes its posted x_ value unless it is marked as a detail key, in
                ' which case the posted value is ignored.
                zLanguage.LanguageID.FormValue = Me.ObjForm.GetValue("x_LanguageID")
            End If
            If Not zLanguage.LanguageName.FldIsDetailKey Then
                zLanguage.LanguageName.FormValue = Me.ObjForm.GetValue("x_LanguageName")
            End If
            If Not zLanguage.LanguageCode.FldIsDetailKey Then
                zLanguage.LanguageCode.FormValue = Me.ObjForm.GetValue("x_LanguageCode")
            End If
            If Not zLanguage.Description.FldIsDetailKey Then
                zLanguage.Description.FormValue = Me.ObjForm.GetValue("x_Description")
            End If
            If Not zLanguage.LanguageIcon.FldIsDetailKey Then
                zLanguage.LanguageIcon.FormValue = Me.ObjForm.GetValue("x_LanguageIcon")
            End If
            If Not zLanguage.UserID_Add.FldIsDetailKey Then
                zLanguage.UserID_Add.FormValue = Me.ObjForm.GetValue("x_UserID_Add")
            End If
            If Not zLanguage.Date_Add.FldIsDetailKey Then
                zLanguage.Date_Add.FormValue = Me.ObjForm.GetValue("x_Date_Add")
                If Me.ObjForm.HasValue("x_Date_Add") Then
                    ' A posted date is converted back with format code 11, the same code RenderRow
                    ' uses with ew_FormatDateTime, so display and storage round-trip.
                    zLanguage.Date_Add.CurrentValue = ew_UnformatDateTime(zLanguage.Date_Add.CurrentValue, 11)
                End If
            End If
            If Not zLanguage.UserID_Edit.FldIsDetailKey Then
                zLanguage.UserID_Edit.FormValue = Me.ObjForm.GetValue("x_UserID_Edit")
            End If
            If Not zLanguage.Date_Edit.FldIsDetailKey Then
                zLanguage.Date_Edit.FormValue = Me.ObjForm.GetValue("x_Date_Edit")
                If Me.ObjForm.HasValue("x_Date_Edit") Then
                    zLanguage.Date_Edit.CurrentValue = ew_UnformatDateTime(zLanguage.Date_Edit.CurrentValue, 11)
                End If
            End If
        End Sub

        ' Restore form values
        Public Sub RestoreFormValues()
            ' The stored row is loaded first and then overwritten with the posted values, so the
            ' page shows what the user typed. LoadRow's result is ignored, so the posted values
            ' are applied even if the record is not found.
            LoadRow()
            zLanguage.LanguageID.CurrentValue = zLanguage.LanguageID.FormValue
            zLanguage.LanguageName.CurrentValue = zLanguage.LanguageName.FormValue
            zLanguage.LanguageCode.CurrentValue = zLanguage.LanguageCode.FormValue
            zLanguage.Description.CurrentValue = zLanguage.Description.FormValue
            zLanguage.LanguageIcon.CurrentValue = zLanguage.LanguageIcon.FormValue
            zLanguage.UserID_Add.CurrentValue = zLanguage.UserID_Add.FormValue
            zLanguage.Date_Add.CurrentValue = zLanguage.Date_Add.FormValue
            ' FormValue holds the date as displayed, so it is unformatted again with code 11 after
            ' being copied.
            zLanguage.Date_Add.CurrentValue = ew_UnformatDateTime(zLanguage.Date_Add.CurrentValue, 11)
            zLanguage.UserID_Edit.CurrentValue = zLanguage.UserID_Edit.FormValue
            zLanguage.Date_Edit.CurrentValue = zLanguage.Date_Edit.FormValue
            zLanguage.Date_Edit.CurrentValue = ew_UnformatDateTime(zLanguage.Date_Edit.CurrentValue, 11)
        End Sub

        ' Load row
        Public Function LoadRow() As Boolean
            Dim dr As SqlDataReader = Nothing
            ' The filter comes from the table's current key; Row_Selecting is called with it
            ' before it becomes CurrentFilter and shapes the SQL.
            Dim sFilter As String = zLanguage.KeyFilter

            ' Call Row Selecting event
            zLanguage.Row_Selecting(sFilter)

            ' Load SQL based on filter
            zLanguage.CurrentFilter = sFilter
            Dim sSql As String = zLanguage.SQL
            ' Any exception while reading counts as "not found" and returns False. Finally closes
            ' the temporary reader on every path, including the Returns inside the Try.
            Try
                dr = Conn.GetTempDataReader(sSql)
                If (Not dr.Read()) Then
                    Return False
                Else
                    LoadRowValues(dr)
                    Return True
                End If
            Catch
                Return False
            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function

        ' Load row values from recordset
        Public Sub LoadRowValues(ByRef dr As SqlDataReader)
            ' A Nothing reader leaves every field as it was.
            If dr Is Nothing Then Exit Sub

            ' Call Row Selected event
            Dim row As System.Collections.Specialized.OrderedDictionary = Conn.GetRow(dr)
            ' Row_Selected receives the row dictionary before its values are copied into the
            ' fields below, which read from that same dictionary.
            zLanguage.Row_Selected(row)
            zLanguage.LanguageID.DbValue = row("LanguageID")
            zLanguage.LanguageName.DbValue = row("LanguageName")
            zLanguage.LanguageCode.DbValue = row("LanguageCode")
            zLanguage.Description.DbValue = row("Description")
            zLanguage.LanguageIcon.DbValue = row("LanguageIcon")
            zLanguage.UserID_Add.DbValue = row("UserID_Add")
            zLanguage.Date_Add.DbValue = row("Date_Add")
            zLanguage.UserID_Edit.DbValue = row("UserID_Edit")
            zLanguage.Date_Edit.DbValue = row("Date_Edit")
        End Sub

        ' Render row values based on field settings
        Public Sub RenderRow()

            ' Call Row_Rendering event
            zLanguage.Row_Rendering()

            '
            '  View  Row
            '

            If zLanguage.RowType = EW_ROWTYPE_VIEW Then

                ' LanguageID
                zLanguage.LanguageID.ViewValue = zLanguage.LanguageID.CurrentValue
                ' View mode copies each field's current value to its view value. The two user-ID
                ' fields are resolved to a person's name, and the two dates are formatted with
                ' code 11.
                zLanguage.LanguageID.ViewCustomAttributes = ""

                ' LanguageName
                zLanguage.LanguageName.ViewValue = zLanguage.LanguageName.CurrentValue
                zLanguage.LanguageName.ViewCustomAttributes = ""

                ' LanguageCode
                zLanguage.LanguageCode.ViewValue = zLanguage.LanguageCode.CurrentValue
                zLanguage.LanguageCode.ViewCustomAttributes = ""

                ' Description
                zLanguage.Description.ViewValue = zLanguage.Description.CurrentValue
                zLanguage.Description.ViewCustomAttributes = ""

                ' LanguageIcon
                zLanguage.LanguageIcon.ViewValue = zLanguage.LanguageIcon.CurrentValue
                zLanguage.LanguageIcon.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(zLanguage.UserID_Add.CurrentValue) Then
                    ' Builds the lookup for the adding user. If ew_AdjustSql returns 7, the query
                    ' becomes "SELECT [FullName] FROM [dbo].[Users] WHERE ([UserID] = 7)".
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(zLanguage.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    ' A matching user shows that user's FullName; with no match, the raw ID value
                    ' is shown instead.
                    If drWrk.Read Then
                        zLanguage.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        zLanguage.UserID_Add.ViewValue = zLanguage.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    ' An empty user ID shows DBNull, and no query is run.
                    zLanguage.UserID_Add.ViewValue = System.DBNull.Value
                End If
                zLanguage.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                zLanguage.Date_Add.ViewValue = zLanguage.Date_Add.CurrentValue
                ' The raw date is copied first and then replaced by its code-11 formatted text.
                zLanguage.Date_Add.ViewValue = ew_FormatDateTime(zLanguage.Date_Add.ViewValue, 11)
                zLanguage.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(zLanguage.UserID_Edit.CurrentValue) Then
                    ' Runs the same lookup as UserID_Add, for the user who last edited the row.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(zLanguage.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        zLanguage.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        zLanguage.UserID_Edit.ViewValue = zLanguage.UserID_Edit.CurrentValue
                    End If
                    ' Each lookup closes its temporary reader before the next one opens.
                    Conn.CloseTempDataReader()
                Else
                    zLanguage.UserID_Edit.ViewValue = System.DBNull.Value
                End If
                zLanguage.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                zLanguage.Date_Edit.ViewValue = zLanguage.Date_Edit.CurrentValue
                zLanguage.Date_Edit.ViewValue = ew_FormatDateTime(zLanguage.Date_Edit.ViewValue, 11)
                zLanguage.Date_Edit.ViewCustomAttributes = ""

                '  LanguageID
                zLanguage.LanguageID.LinkCustomAttributes = ""
                ' View-mode links and tooltips are cleared for every field, so nothing is rendered
                ' as a link.
                zLanguage.LanguageID.HrefValue = ""
                zLanguage.LanguageID.TooltipValue = ""

                '  LanguageName
                zLanguage.LanguageName.LinkCustomAttributes = ""
                zLanguage.LanguageName.HrefValue = ""
                zLanguage.LanguageName.TooltipValue = ""

                '  LanguageCode
                zLanguage.LanguageCode.LinkCustomAttributes = ""
                zLanguage.LanguageCode.HrefValue = ""
                zLanguage.LanguageCode.TooltipValue = ""

                '  Description
                zLanguage.Description.LinkCustomAttributes = ""
                zLanguage.Description.HrefValue = ""
                zLanguage.Description.TooltipValue = ""

                '  LanguageIcon
                zLanguage.LanguageIcon.LinkCustomAttributes = ""
                zLanguage.LanguageIcon.HrefValue = ""
                zLanguage.LanguageIcon.TooltipValue = ""

                '  UserID_Add
                zLanguage.UserID_Add.LinkCustomAttributes = ""
                zLanguage.UserID_Add.HrefValue = ""
                zLanguage.UserID_Add.TooltipValue = ""

                '  Date_Add
                zLanguage.Date_Add.LinkCustomAttributes = ""
                zLanguage.Date_Add.HrefValue = ""
                zLanguage.Date_Add.TooltipValue = ""

                '  UserID_Edit
                zLanguage.UserID_Edit.LinkCustomAttributes = ""
                zLanguage.UserID_Edit.HrefValue = ""
                zLanguage.UserID_Edit.TooltipValue = ""

                '  Date_Edit
                zLanguage.Date_Edit.LinkCustomAttributes = ""
                zLanguage.Date_Edit.HrefValue = ""
                zLanguage.Date_Edit.TooltipValue = ""
            ElseIf zLanguage.RowType = EW_ROWTYPE_EDIT Then ' Edit row

                '
                '  Edit Row
                '

                ' LanguageID
                zLanguage.LanguageID.EditCustomAttributes = ""
                ' Edit mode fills input values only for the key and the four editable fields; the
                ' audit fields get no EditValue because EditRow sets them itself. The key is
                ' copied as is, while the text fields below are HTML-encoded before being placed
                ' in inputs.
                zLanguage.LanguageID.EditValue = zLanguage.LanguageID.CurrentValue
                zLanguage.LanguageID.ViewCustomAttributes = ""

                ' LanguageName
                zLanguage.LanguageName.EditCustomAttributes = ""
                ' Encoding keeps characters such as quotes or angle brackets in a stored name from
                ' breaking the input markup.
                zLanguage.LanguageName.EditValue = ew_HtmlEncode(zLanguage.LanguageName.CurrentValue)

                ' LanguageCode
                zLanguage.LanguageCode.EditCustomAttributes = ""
                zLanguage.LanguageCode.EditValue = ew_HtmlEncode(zLanguage.LanguageCode.CurrentValue)

                ' Description
                zLanguage.Description.EditCustomAttributes = ""
                zLanguage.Description.EditValue = ew_HtmlEncode(zLanguage.Description.CurrentValue)

                ' LanguageIcon
                zLanguage.LanguageIcon.EditCustomAttributes = ""
                zLanguage.LanguageIcon.EditValue = ew_HtmlEncode(zLanguage.LanguageIcon.CurrentValue)

                ' Edit refer script
                '  LanguageID
                zLanguage.LanguageID.HrefValue = ""

                '  LanguageName
                zLanguage.LanguageName.HrefValue = ""

                '  LanguageCode
                zLanguage.LanguageCode.HrefValue = ""

                '  Description
                zLanguage.Description.HrefValue = ""

                '  LanguageIcon
                zLanguage.LanguageIcon.HrefValue = ""

                '  UserID_Add
                zLanguage.UserID_Add.HrefValue = ""

                '  Date_Add
                zLanguage.Date_Add.HrefValue = ""

                '  UserID_Edit
                zLanguage.UserID_Edit.HrefValue = ""

                '  Date_Edit
                zLanguage.Date_Edit.HrefValue = ""
            End If

            ' Set up field titles for add, edit and search rows
            If zLanguage.RowType = EW_ROWTYPE_ADD OrElse zLanguage.RowType = EW_ROWTYPE_EDIT OrElse zLanguage.RowType = EW_ROWTYPE_SEARCH Then
                ' Titles are set up only for add, edit and search rows, not for view rows.
                zLanguage.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If zLanguage.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                ' Aggregate-init rows skip the Row_Rendered hook; every other row type calls it.
                zLanguage.Row_Rendered()
            End If
        End Sub

        ' Validate form
        Public Function ValidateForm() As Boolean

            ' Initialize
            gsFormError = ""
            ' LanguageName is the only required field. If it is empty, gsFormError receives the
            ' EnterRequiredField phrase, then " - " and the field's caption.
            If ew_Empty(zLanguage.LanguageName.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & zLanguage.LanguageName.FldCaption)
            End If

            ' Call Form_CustomValidate event
            Dim sFormCustomError As String = ""
            ' Because AndAlso short-circuits, the custom validation hook runs only when the
            ' built-in check passed. Its error text is appended to gsFormError in either case.
            ValidateForm = ew_Empty(gsFormError)
            ValidateForm = ValidateForm AndAlso Form_CustomValidate(sFormCustomError)
            ew_AddMessage(gsFormError, sFormCustomError)
        End Function

        ' Update record based on key values
        Public Function EditRow() As Boolean
            ' Re-reads the record by key to capture its original values, then builds rnew with the
            ' new values. rnew holds the four editable fields plus the edit audit fields, and the
            ' key and the add audit fields are never included. Both the original and new values go
            ' to the Row_Updating and Row_Updated hooks.
            Dim bEditRow As Boolean = False
            Dim dr As SqlDataReader = Nothing
            Dim row As System.Collections.Specialized.OrderedDictionary
            Dim rnew As System.Collections.Specialized.OrderedDictionary
            row = Nothing
            rnew = New System.Collections.Specialized.OrderedDictionary
            Dim sFilter As String = zLanguage.KeyFilter
            zLanguage.CurrentFilter = sFilter

            ' Load rows for original values
            Dim sSql As String = zLanguage.SQL
            Try
                ' This is a regular reader, not a temporary one, so each exit path below closes it
                ' explicitly.
                dr = Conn.GetDataReader(sSql)
            Catch ex As Exception
                Me.FailureMessage = ex.Message
                If dr IsNot Nothing Then dr.Close()
                Return False
            End Try

            ' Row not found
            If Not dr.Read() Then
                ' The record vanished between display and post, so the update fails without any
                ' message set here.
                dr.Close()
                Return False
            End If

            ' Set up old values
            Try
                row = Conn.GetRow(dr)
                ' Each field gets its current value and a fallback: "" for LanguageName and DBNull
                ' for the others. Each call also receives the field's ReadOnly flag.
                zLanguage.LanguageName.SetDbValue(rnew, zLanguage.LanguageName.CurrentValue, "", zLanguage.LanguageName.ReadOnly)
                zLanguage.LanguageCode.SetDbValue(rnew, zLanguage.LanguageCode.CurrentValue, System.DBNull.Value, zLanguage.LanguageCode.ReadOnly)
                zLanguage.Description.SetDbValue(rnew, zLanguage.Description.CurrentValue, System.DBNull.Value, zLanguage.Description.ReadOnly)
                zLanguage.LanguageIcon.SetDbValue(rnew, zLanguage.LanguageIcon.CurrentValue, System.DBNull.Value, zLanguage.LanguageIcon.ReadOnly)
                ' The edit audit fields are always set from the logged-in user and the current
                ' time, never from the form, and are put into rnew directly.
                zLanguage.UserID_Edit.DbValue = CurrentUserID()
                rnew("UserID_Edit") = zLanguage.UserID_Edit.DbValue
                zLanguage.Date_Edit.DbValue = ew_CurrentDateTime()
                rnew("Date_Edit") = zLanguage.Date_Edit.DbValue
            Catch ex As Exception
                Me.FailureMessage = ex.Message
                dr.Close()
                Return False
            End Try
            ' The reader is closed before the update, so the row is not held open while it is
            ' written.
            dr.Close()

            ' Call Row Updating event
            If zLanguage.Row_Updating(row, rnew) Then
                Try
                    If rnew.Count > 0 Then
                        ' Success means at least one row was affected; an update that touches zero
                        ' rows counts as a failure.
                        bEditRow = (zLanguage.Update(rnew) > 0)
                    Else
                        ' With nothing to write, the edit is treated as successful.
                        bEditRow = True
                    End If
                Catch ex As Exception
                    ' A database error becomes the failure message, and Row_Updated is skipped.
                    Me.FailureMessage = ex.Message
                    Return False
                End Try
            Else
                If zLanguage.CancelMessage <> "" Then
                    Me.FailureMessage = zLanguage.CancelMessage
                    zLanguage.CancelMessage = ""
                Else
                    Me.FailureMessage = Language.Phrase("UpdateCancelled")
                End If
                bEditRow = False
            End If

            ' Call Row_Updated event
            If bEditRow Then
                ' Row_Updated runs only after a successful update or an empty change set.
                zLanguage.Row_Updated(row, rnew)
            End If
            Return bEditRow
        End Function

        ' Page Load event
        Sub Page_Load()
        End Sub

        ' Page Unload event
        Sub Page_Unload()
        End Sub

        ' Page Redirecting event
        Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing event
        ' type = ""|"success"|"failure"
        Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        ' Page Data Rendering event
        Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Sub Page_DataRendered(ByRef footer As String)
        End Sub

        ' Form Custom Validate event
        Function Form_CustomValidate(ByRef CustomError As String) As Boolean

            ' Return error message in CustomError
            Form_CustomValidate = True
        End Function

    End Class
End Class
