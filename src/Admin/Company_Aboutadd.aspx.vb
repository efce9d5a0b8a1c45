' Adds one Company_About record from a posted form, optionally starting from a copy of an existing
' record and inserting Company_AboutDictionary detail rows with it. The outer page's Page_Load
' stores the posted fields in session, builds the nested cCompany_About_add object and runs its
' Page_Init, which checks login and add permission. It then runs Page_Main, which picks action I
' (blank form), C (copy of the keyed record) or A (insert), and finally renders the row as an add
' row. Table objects live on the parent page and are reached through pass-through properties.
' Messages accumulate in session so they survive the redirect after a successful insert, and
' ShowMessage prints and clears them.
Imports AspNetMaker9_Travel_System_Centralized
Imports System.Web

Partial Public Class Company_Aboutadd
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Page object for this request; it is created in Page_Load and disposed in Page_Unload, which
    ''' skips disposal when the object was never created.
    ''' </summary>
    Public Company_About_add As cCompany_About_add

    '
    ' Page_Load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Page init
        Company_About_add = New cCompany_About_add(Me)

        ' Initialize common variables
        Dim ocForm As New System.Collections.Specialized.NameValueCollection
        ' Copies the posted form fields into a fresh collection and stores it in session under
        ' EW_FORM_VALUES for the rest of the request; Page_Unload clears and removes it, so it
        ' does not outlive the request.
        ocForm.Add(Request.Form)
        Session("EW_FORM_VALUES") = ocForm

        ' CurrentPage is set before Page_Init so that code run from Page_Init and Page_Main sees
        ' this page object as the current page.
        CurrentPage = Company_About_add
        Company_About_add.Page_Init()

        ' Page main processing
        Response.Buffer = True
        ew_Header(False)
        ' Page_Main may end the response by redirecting through Page_Terminate; otherwise it
        ' returns with field values prepared by RenderRow.
        Company_About_add.Page_Main()
    End Sub

    '
    ' Page_Unload
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Clear form values
        If Session("EW_FORM_VALUES") IsNot Nothing Then
            ' The collection is cleared before the session entry is removed, so any other
            ' reference to the same collection also sees it empty.
            DirectCast(Session("EW_FORM_VALUES"), System.Collections.Specialized.NameValueCollection).Clear()
            Session.Remove("EW_FORM_VALUES")
        End If

        ' Unload page
        If Not Company_About_add Is Nothing Then Company_About_add.Dispose()
    End Sub

    '
    ' Page class
    '
    Public Class cCompany_About_add
        Inherits AspNetMakerPage
        Implements System.IDisposable

        ''' <summary>
        ''' Scratch fields shared by the lookup queries in RenderRow. Each lookup block overwrites
        ''' them, so their values mean something only inside the block that set them.
        ''' </summary>
        Private RsWrk As ArrayList ' Recordset
        Private drWrk As System.Data.Common.DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Private sLookupTblFilter As String
        Private arwrk As String()
        Private alwrk As ArrayList
        Private odwrk As System.Collections.Specialized.OrderedDictionary ' Data
        Private armultiwrk As String()
        ''' <summary>
        ''' Header and footer text; ShowPageHeader and ShowPageFooter pass them through the
        ''' rendering hooks and print them only when the result is non-empty.
        ''' </summary>
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        Public DbMasterFilter As String
        Public DbDetailFilter As String
        Public Priv As Integer
        ''' <summary>
        ''' Reader over the stored record, set by LoadOldRecord. Page_Main turns it into a row
        ''' dictionary and passes it to AddRow as the old values for the insert events; it is
        ''' Nothing when no key is stored.
        ''' </summary>
        Public OldRecordset As System.Data.SqlClient.SqlDataReader = Nothing
        ''' <summary>
        ''' True when the page starts from an existing record. It is set in Page_Main and read by
        ''' SetUpDetailParms to put the detail grid in copy mode rather than add mode.
        ''' </summary>
        Public CopyRecord As Boolean

        '
        ' Session Property
        '
        Public Property Message() As String
            Get
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ' Setting a message appends it to whatever is already in session through
                ' ew_AddMessage instead of replacing it, so two assignments in one request are
                ' both shown. Only ShowMessage or a direct session write clears it.
                Dim sMessage As String = System.Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Message") = sMessage
            End Set
        End Property

        ''' <summary>
        ''' Same append-in-session pattern as Message, under its own key, so failure text is kept
        ''' apart from plain and success text.
        ''' </summary>
        Public Property FailureMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(ByVal v As String)
                Dim sMessage As String = System.Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = sMessage
            End Set
        End Property

        ''' <summary>
        ''' Success text accumulates the same way; Page_Main sets it just before redirecting, and
        ''' the next page shows it.
        ''' </summary>
        Public Property SuccessMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(ByVal v As String)
                Dim sMessage As String = System.Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Success_Message") = sMessage
            End Set
        End Property

        ' Show message
        Public Sub ShowMessage()
            Dim sErrorMessage As String
            ' Each of the three messages goes through Message_Showing, which may rewrite it by
            ' reference. A message is written as a paragraph with its own CSS class only when
            ' non-empty, and is then blanked in session so it appears once. The order is plain,
            ' success, failure.
            Dim sMessage As String = Message
            ' Message Showing event
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If
            Dim sSuccessMessage As String = SuccessMessage
            ' Message Showing event
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If
            sErrorMessage = FailureMessage
            ' Message Showing event
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        Public ReadOnly Property PageUrl() As String
            Get
                ' Builds the current page name followed by ? and, when tokens are used,
                ' t=<TableVar>&. The result always ends in ? or &, so callers can append
                ' name=value pairs directly.
                Dim sUrl As String = ew_CurrentPage() & "?"
                If Company_About.UseTokenInUrl Then sUrl &= "t=" & Company_About.TableVar & "&" ' Add page token
                Return sUrl
            End Get
        End Property

        '
        ' Show Page Header
        '
        Public Sub ShowPageHeader()
            ' Header text is passed to Page_DataRendering by reference, so the hook can replace or
            ' clear it before the empty check.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        '
        ' Show Page Footer
        '
        Public Sub ShowPageFooter()
            ' Footer text goes through Page_DataRendered by reference in the same way before it is
            ' printed.
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        ' Validate page request
        Public Function IsPageRequest() As Boolean
            ' Without URL tokens every request counts as meant for this page. With tokens, t must
            ' equal the table variable: a non-empty t in the query string is checked after the
            ' form value and overrides it, and a request with neither gives False.
            If Company_About.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If Not ObjForm Is Nothing Then
                    bPageRequest = (Company_About.TableVar = ObjForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then
                    bPageRequest = (Company_About.TableVar = ew_Get("t"))
                End If
                Return bPageRequest
            Else
                Return True
            End If
        End Function

        '
        ' Convert to Asp Page
        '
        Public ReadOnly Property AspNetPage() As Company_Aboutadd
            Get
                ' Casts the parent page stored by the constructor; Page_Load passes the outer
                ' Company_Aboutadd page, so the cast matches.
                Return CType(Me.m_ParentPage, Company_Aboutadd)
            End Get
        End Property

        '
        ' Page Object
        '
        Public Property Company_About() As cCompany_About
            Get
                ' Table objects are stored on the parent page, not here. These four properties
                ' read and write through to it, so the page object and the parent share one
                ' instance of each.
                Return ParentPage.Company_About
            End Get
            Set(ByVal Value As cCompany_About)
                ParentPage.Company_About = Value
            End Set
        End Property

        '
        ' Page Object
        '
        Public Property Company_AboutDictionary_grid() As cCompany_AboutDictionary_grid
            Get
                Return ParentPage.Company_AboutDictionary_grid
            End Get
            Set(ByVal Value As cCompany_AboutDictionary_grid)
                ParentPage.Company_AboutDictionary_grid = Value
            End Set
        End Property

        '
        ' Page Object
        '
        Public Property Company_AboutDictionary() As cCompany_AboutDictionary
            Get
                Return ParentPage.Company_AboutDictionary
            End Get
            Set(ByVal Value As cCompany_AboutDictionary)
                ParentPage.Company_AboutDictionary = Value
            End Set
        End Property

        '
        ' Page Object
        '
        Public Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(ByVal Value As cUsers)
                ParentPage.Users = Value
            End Set
        End Property

        '
        'Class initialize
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)

            ' Each shared object is created only when the parent page does not already hold one,
            ' so an existing instance is reused. The grid object receives the parent page, while
            ' the table objects receive this page object.
            MyBase.New()

            ' Parent constructor
            m_ParentPage = APage

            ' Page ID
            m_Page = Me
            m_PageID = "add"

            ' Page object name
            m_PageObjName = "Company_About_add"

            ' Page object type name
            m_PageObjTypeName = "cCompany_About_add"

            ' Initialize language object
            If Me.Language Is Nothing Then Me.Language = New cLanguage(Me)

            ' Initialize table object
            If Company_About Is Nothing Then Company_About = New cCompany_About(Me)

            ' Initialize detail object
            If Company_AboutDictionary_grid Is Nothing Then Company_AboutDictionary_grid = New cCompany_AboutDictionary_grid(Me.ParentPage)

            ' Initialize detail table object
            If Company_AboutDictionary Is Nothing Then Company_AboutDictionary = New cCompany_AboutDictionary(Me)

            ' Initialize table object
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Table name (for backward compatibility)
            m_TableName = "Company_About"

            ' Initialize table object
            m_Table = Company_About
            ' m_Table and CurrentTable both point at the master table object, making it the table
            ' that shared helpers act on during this request.
            CurrentTable = Company_About ' Set current table

            ' Open connection
            If Me.Conn Is Nothing Then Me.Conn = New cConnection()
        End Sub

        '
        ' Page_Init
        '
        Public Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' Login is checked both before and after the user level is loaded, and each redirect
            ' to login.aspx first saves the current URL. Page_Terminate redirects with
            ' Response.Redirect, which ends the response, so code after a failed check does not
            ' run.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' A user without add permission is sent to the list page; the URL is saved first, as
            ' with the login redirects.
            If Not Security.CanAdd Then
                Security.SaveLastUrl()
                Page_Terminate("Company_Aboutlist.aspx") ' No permision, return to list
            End If
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user, between the loading and loaded
            ' hooks.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create form object
            ObjForm = New cFormObj()

            ' Page load event, used in current page
            ParentPage.Page_Loading()
            ' ObjForm is created before this point because Page_Main reads the posted action and
            ' field values from it; the parent-page and local load hooks run once it exists.
            Page_Load()
        End Sub

        '
        ' Page_Terminate
        '
        Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
            ' Dispose runs the same cleanup as a redirect but passes an empty URL, so no redirect
            ' takes place.
            Page_Terminate("")
        End Sub

        ''' <summary>
        ''' Runs the unload hooks, then Page_Redirecting, which receives the URL by reference and
        ''' can change or blank it. It then disposes the connection and all four table objects, and
        ''' redirects only for a non-empty URL. Response.Clear discards buffered output, which is
        ''' possible because Page_Load turned buffering on.
        ''' </summary>
        Public Sub Page_Terminate(ByVal url As String)

            ' Page Unload event
            Page_Unload()

            ' Global Page Unloaded event (in userfn.asp)
            ParentPage.Page_Unloaded()

            ' Page Redirecting event
            Page_Redirecting(url)

            ' Close connection
            Me.Conn.Dispose()
            Company_About.Dispose()
            Company_AboutDictionary_grid.Dispose()
            Company_AboutDictionary.Dispose()
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(url) Then
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page_Main
        '
        Public Sub Page_Main()

            ' Process form if post back
            If ew_NotEmpty(ObjForm.GetValue("a_add")) Then
                ' A non-empty a_add field marks a postback, and its value becomes the action code.
                ' LoadOldRecord runs before the form values are loaded, so values from the stored
                ' record are then overwritten by what was posted; its result also sets CopyRecord.
                Company_About.CurrentAction = ObjForm.GetValue("a_add")
                CopyRecord = LoadOldRecord() ' Load old recordset
                LoadFormValues() ' Load form values

                ' Set up detail parameters
                SetUpDetailParms()

                ' Validate form
                If Not ValidateForm() Then
                    ' When validation fails, the action falls back to I, so the Select below
                    ' inserts nothing and the form is shown again with the posted values and the
                    ' collected errors.
                    Company_About.CurrentAction = "I" ' Form error, reset action
                    Company_About.EventCancelled = True ' Event cancelled
                    RestoreFormValues() ' Restore form values
                    FailureMessage = gsFormError
                End If
            Else
                ' On a first visit, an AboutID in the query string means copying that record
                ' (action C); without one the key is cleared and a blank record with defaults is
                ' shown (action I). For example, ?AboutID=12 sets the key to 12, and LoadRow later
                ' loads row 12 as the starting values.
                CopyRecord = True
                If ew_Get("AboutID") <> "" Then
                    Company_About.AboutID.QueryStringValue = ew_Get("AboutID") ' Get key from QueryString
                    Company_About.SetKey("AboutID", Company_About.AboutID.CurrentValue) ' Set up key
                Else
                    Company_About.SetKey("AboutID", "") ' Clear key
                    CopyRecord = False
                End If
                If CopyRecord Then
                    Company_About.CurrentAction = "C" ' Copy record
                Else
                    Company_About.CurrentAction = "I" ' Display blank record
                    LoadDefaultValues() ' Load default values
                End If
            End If

            ' Set up detail parameters
            SetUpDetailParms()

            ' Perform action according to action code
            Dim sReturnUrl As String
            Select Case Company_About.CurrentAction
                Case "I" ' Blank record, no action required
                Case "C" ' Copy an existing record
                    ' If the key matches no row, the failure message is stored in session and the
                    ' user is sent back to the list page.
                    If Not LoadRow() Then ' Load record based on key
                        FailureMessage = Language.Phrase("NoRecord") ' No record
                        Page_Terminate("Company_Aboutlist.aspx") ' No matching record, return to list
                    End If
                Case "A" ' Add new record
                    Company_About.SendEmail = True ' Send email on add success
                    ' OldRecordset, read earlier by LoadOldRecord, is converted to a dictionary
                    ' and passed to AddRow as the old row for the insert events.
                    If AddRow(Me.Conn.GetRow(OldRecordset)) Then ' Add successful
                        SuccessMessage = Language.Phrase("AddSuccess") ' Set up success message
                        ' After a successful insert the user goes to the detail URL when a detail
                        ' table is active, otherwise to the return URL. A return URL that names
                        ' the view page is replaced by ViewUrl, which carries the new key.
                        If ew_NotEmpty(Company_About.CurrentDetailTable) Then
                            sReturnUrl = Company_About.DetailUrl
                        Else
                            sReturnUrl = Company_About.ReturnUrl
                        End If
                        If ew_GetPageName(sReturnUrl) = "Company_Aboutview.aspx" Then sReturnUrl = Company_About.ViewUrl ' View page, return to view page with key
                        Page_Terminate(sReturnUrl) ' Clean up and return
                    Else
                        ' AddRow has already set FailureMessage; the form is refilled with the
                        ' posted values so the user can correct them.
                        Company_About.EventCancelled = True ' Event cancelled
                        RestoreFormValues() ' Add failed, restore form values
                    End If
            End Select

            ' Render row based on row type
            Company_About.RowType = EW_ROWTYPE_ADD  ' Render add type

            ' Render row
            Company_About.ResetAttrs()
            ' Whatever the action, the row is rendered as an add row, including after a copy load
            ' or a failed post.
            RenderRow()
        End Sub

        '
        ' Get upload files
        '
        Sub GetUploadFiles()

            ' Get upload data
            Dim index As Integer = ObjForm.Index
            ' Reads a_confirm from form row 0, then restores the form's previous Index so callers
            ' working through form rows are not disturbed.
            ObjForm.Index = 0
            Dim confirmPage As Boolean = ew_NotEmpty(ObjForm.GetValue("a_confirm"))
            ObjForm.Index = index
        End Sub

        '
        ' Load default values
        '
        Sub LoadDefaultValues()
            ' Blank-record defaults: Sort and Show start at 1, and the other editable fields start
            ' at DBNull with OldValue matching CurrentValue.
            Company_About.CompanyID.CurrentValue = DBNull.Value
            Company_About.CompanyID.OldValue = Company_About.CompanyID.CurrentValue
            Company_About.Title_Unused.CurrentValue = DBNull.Value
            Company_About.Title_Unused.OldValue = Company_About.Title_Unused.CurrentValue
            Company_About.Sort.CurrentValue = 1
            Company_About.Show.CurrentValue = 1
            Company_About.ApplicationIDs.CurrentValue = DBNull.Value
            Company_About.ApplicationIDs.OldValue = Company_About.ApplicationIDs.CurrentValue
            Company_About.UserID_Add.CurrentValue = DBNull.Value
            Company_About.UserID_Add.OldValue = Company_About.UserID_Add.CurrentValue
            Company_About.Date_Add.CurrentValue = DBNull.Value
            Company_About.Date_Add.OldValue = Company_About.Date_Add.CurrentValue
        End Sub

        ' Load form values
        Sub LoadFormValues()

            ' Load from form
            If Not Company_About.CompanyID.FldIsDetailKey Then
                ' A field flagged as a detail key keeps its master-supplied value instead of being
                ' overwritten by the form; every other field takes its posted x_ value.
                Company_About.CompanyID.FormValue = ObjForm.GetValue("x_CompanyID")
            End If
            If Not Company_About.Title_Unused.FldIsDetailKey Then
                Company_About.Title_Unused.FormValue = ObjForm.GetValue("x_Title_Unused")
            End If
            If Not Company_About.Sort.FldIsDetailKey Then
                Company_About.Sort.FormValue = ObjForm.GetValue("x_Sort")
            End If
            If Not Company_About.Show.FldIsDetailKey Then
                Company_About.Show.FormValue = ObjForm.GetValue("x_Show")
            End If
            If Not Company_About.ApplicationIDs.FldIsDetailKey Then
                Company_About.ApplicationIDs.FormValue = ObjForm.GetValue("x_ApplicationIDs")
            End If
            If Not Company_About.UserID_Add.FldIsDetailKey Then
                Company_About.UserID_Add.FormValue = ObjForm.GetValue("x_UserID_Add")
            End If
            If Not Company_About.Date_Add.FldIsDetailKey Then
                Company_About.Date_Add.FormValue = ObjForm.GetValue("x_Date_Add")
                ' The posted date is converted from display format 11 back to a storable value,
                ' but only when the form actually carries x_Date_Add.
                If ObjForm.HasValue("x_Date_Add") Then
                    Company_About.Date_Add.CurrentValue = ew_UnformatDateTime(Company_About.Date_Add.CurrentValue, 11)
                End If
            End If
        End Sub

        ' Restore form values
        Sub RestoreFormValues()
            ' LoadOldRecord first restores the stored key and record; each field's CurrentValue is
            ' then overwritten with its posted FormValue, so the redisplayed form shows what the
            ' user entered. Date_Add is unformatted here unconditionally, unlike in
            ' LoadFormValues.
            LoadOldRecord()
            Company_About.CompanyID.CurrentValue = Company_About.CompanyID.FormValue
            Company_About.Title_Unused.CurrentValue = Company_About.Title_Unused.FormValue
            Company_About.Sort.CurrentValue = Company_About.Sort.FormValue
            Company_About.Show.CurrentValue = Company_About.Show.FormValue
            Company_About.ApplicationIDs.CurrentValue = Company_About.ApplicationIDs.FormValue
            Company_About.UserID_Add.CurrentValue = Company_About.UserID_Add.FormValue
            Company_About.Date_Add.CurrentValue = Company_About.Date_Add.FormValue
            Company_About.Date_Add.CurrentValue = ew_UnformatDateTime(Company_About.Date_Add.CurrentValue, 11)
            Company_About.AboutID.CurrentValue = Company_About.AboutID.FormValue
        End Sub

        '
        ' Load row based on key values
        '
        Public Function LoadRow() As Boolean
            Dim rs As System.Data.SqlClient.SqlDataReader = Nothing
            ' KeyFilter comes from the key set in Page_Main. Row_Selecting may rewrite the filter
            ' by reference before it becomes CurrentFilter and shapes Company_About.SQL.
            Dim sFilter As String = Company_About.KeyFilter

            ' Call Row Selecting event
            Company_About.Row_Selecting(sFilter)

            ' Load SQL based on filter
            Company_About.CurrentFilter = sFilter
            Dim sSql As String = Company_About.SQL
            ' Returns True only when the query yields a row. An empty result or any exception
            ' gives False, and the temporary reader is closed in every case.
            Try
                rs = Me.Conn.GetTempDataReader(sSql)
                If Not rs.Read Then
                    Return False
                Else
                    LoadRowValues(rs) ' Load row values
                    Return True
                End If
            Catch
                Return False
            Finally
                Me.Conn.CloseTempDataReader()
            End Try
        End Function

        '
        ' Load row values from recordset
        '
        Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            ' A Nothing reader leaves all field values unchanged.
            If dr Is Nothing Then
                Return
            End If

            ' The current reader row is turned into a dictionary and passed to Row_Selected, which
            ' can adjust it before the values are copied into the fields.
            Dim row As System.Collections.Specialized.OrderedDictionary = Me.Conn.GetRow(dr)

            ' Call Row_Selected event
            Company_About.Row_Selected(row)
            Company_About.AboutID.DbValue = row("AboutID")
            Company_About.CompanyID.DbValue = row("CompanyID")
            Company_About.Title_Unused.DbValue = row("Title_Unused")
            Company_About.Sort.DbValue = row("Sort")
            ' Show is normalised to the strings 1 or 0, which is what RenderRow compares against
            ' and what the Show option list uses as values. For example, a stored True becomes 1.
            Company_About.Show.DbValue = IIf(ew_ConvertToBool(row("Show")) = True, "1", "0")
            Company_About.ApplicationIDs.DbValue = row("ApplicationIDs")
            Company_About.UserID_Add.DbValue = row("UserID_Add")
            Company_About.Date_Add.DbValue = row("Date_Add")
            Company_About.UserID_Edit.DbValue = row("UserID_Edit")
            Company_About.Date_Edit.DbValue = row("Date_Edit")
        End Sub

        '
        ' Load old record
        '
        Function LoadOldRecord() As Boolean

            ' Load key values from Session
            Dim bValidKey As Boolean = True
            ' The key comes from the table object's stored key, which Page_Main set from the query
            ' string on the first visit.
            If ew_NotEmpty(Company_About.GetKey("AboutID")) Then
                Company_About.AboutID.CurrentValue = Company_About.GetKey("AboutID") ' AboutID
            Else
                bValidKey = False
            End If

            ' Load old recordset
            If bValidKey Then
                Company_About.CurrentFilter = Company_About.KeyFilter
                Dim sSql As String = Company_About.SQL
                ' The reader is kept in OldRecordset for use by AddRow. When the first row is
                ' read, the field values are loaded from it and the function returns True at once.
                OldRecordset = Me.Conn.GetTempDataReader(sSql)

                ' Load row values
                If Not OldRecordset Is Nothing Then
                    If OldRecordset.Read Then
                        LoadRowValues(OldRecordset)
                        Return True
                    End If
                End If
            Else
                OldRecordset = Nothing
            End If

            ' Reaching this line means either there was no key (False) or a key whose query found
            ' no row (True). For example, key 12 with no row 12 still returns True and leaves the
            ' fields unloaded.
            Return bValidKey
        End Function

        '
        ' Render row values based on field settings
        '
        Sub RenderRow()
            ' Call Row_Rendering event
            Company_About.Row_Rendering()

            ' Common render codes for all row types
            ' CompanyID
            ' Title_Unused
            ' Sort
            ' Show
            ' ApplicationIDs
            ' UserID_Add
            ' Date_Add
            ' UserID_Edit
            ' Date_Edit

            If Company_About.RowType = EW_ROWTYPE_VIEW Then ' View row

                ' CompanyID
                If ew_NotEmpty(Company_About.CompanyID.CurrentValue) Then
                    ' In view rendering, a CompanyID lookup shows the company name in place of the
                    ' ID and falls back to the raw ID when no row matches. For example, CompanyID
                    ' 7 builds SELECT [Name_Unused] FROM [dbo].[Company] WHERE ([CompanyID] >= 0)
                    ' AND ([CompanyID] = 7) ORDER BY [Name_Unused] Asc.
                    sFilterWrk = "[CompanyID] = " & ew_AdjustSql(Company_About.CompanyID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Company]"
                    sWhereWrk = ""
                    sLookupTblFilter = "[CompanyID] >= 0"
                    ' Each WHERE part is wrapped in parentheses and joined with AND only when both
                    ' sides are non-empty; the same pattern recurs in every lookup below.
                    If ew_NotEmpty(sLookupTblFilter) Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sLookupTblFilter & ")"
                    End If
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                    ' Set up default sort
                    sSqlWrk &= " ORDER BY [Name_Unused] Asc"
                    drWrk = Me.Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Company_About.CompanyID.ViewValue = drWrk("Name_Unused")
                    Else
                        Company_About.CompanyID.ViewValue = Company_About.CompanyID.CurrentValue
                    End If
                    Me.Conn.CloseTempDataReader()
                Else
                    Company_About.CompanyID.ViewValue = DBNull.Value
                End If
                Company_About.CompanyID.ViewCustomAttributes = ""

                ' Title_Unused
                Company_About.Title_Unused.ViewValue = Company_About.Title_Unused.CurrentValue
                Company_About.Title_Unused.ViewCustomAttributes = ""

                ' Sort
                Company_About.Sort.ViewValue = Company_About.Sort.CurrentValue
                Company_About.Sort.ViewCustomAttributes = ""

                ' Show
                If Convert.ToString(Company_About.Show.CurrentValue) = "1" Then
                    ' A stored 1 shows the first tag caption and any other value the second, with
                    ' Y and N used when a caption is empty.
                    Company_About.Show.ViewValue = IIf(Company_About.Show.FldTagCaption(1) <> "", Company_About.Show.FldTagCaption(1), "Y")
                Else
                    Company_About.Show.ViewValue = IIf(Company_About.Show.FldTagCaption(2) <> "", Company_About.Show.FldTagCaption(2), "N")
                End If
                Company_About.Show.ViewCustomAttributes = ""

                ' ApplicationIDs
                If ew_NotEmpty(Company_About.ApplicationIDs.CurrentValue) Then
                    ' ApplicationIDs holds a comma-separated list, and each trimmed entry becomes
                    ' an OR-ed equality. For example, 3, 5 gives dbo.Application.ApplicationID = 3
                    ' OR dbo.Application.ApplicationID = 5, which is then combined with the
                    ' IsPaid, Show_About and CurrentParentUserID filters.
                    arwrk = Convert.ToString(Company_About.ApplicationIDs.CurrentValue).Split(","c)
                    sFilterWrk = ""
                    For Each wrk As String In arwrk
                        If sFilterWrk <> "" Then sFilterWrk &= " OR "
                        sFilterWrk &= "dbo.Application.ApplicationID = " & ew_AdjustSql(wrk.Trim()) & ""
                    Next
                    sSqlWrk = "SELECT DISTINCT dbo.Application.ApplicationName AS [ApplicationName] FROM dbo.Application INNER JOIN dbo.CompanyApplicationServices ON dbo.Application.ApplicationID = dbo.CompanyApplicationServices.ApplicationID"
                    sWhereWrk = "(dbo.CompanyApplicationServices.IsPaid = 1)"
                    sLookupTblFilter = "[Show_About] = 1 and [CompanyID] =" + CurrentParentUserID()
                    If ew_NotEmpty(sLookupTblFilter) Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sLookupTblFilter & ")"
                    End If
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                    RsWrk = Me.Conn.GetRows(sSqlWrk)
                    Company_About.ApplicationIDs.ViewValue = ""
                    ' Matching names are joined with ew_ViewOptionSeparator between entries but
                    ' not after the last; with no matches the view value stays an empty string
                    ' rather than DBNull.
                    For rowcntwrk As Integer = 0 To RsWrk.Count - 1
                        odwrk = CType(RsWrk(rowcntwrk), System.Collections.Specialized.OrderedDictionary)
                        Company_About.ApplicationIDs.ViewValue &= odwrk("ApplicationName")
                        If rowcntwrk < RsWrk.Count - 1 Then Company_About.ApplicationIDs.ViewValue &= ew_ViewOptionSeparator(rowcntwrk)
                    Next
                Else
                    Company_About.ApplicationIDs.ViewValue = DBNull.Value
                End If
                Company_About.ApplicationIDs.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(Company_About.UserID_Add.CurrentValue) Then
                    ' UserID_Add and UserID_Edit show the user's FullName from Users, or the raw
                    ' ID when no user matches.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Company_About.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                    drWrk = Me.Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Company_About.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        Company_About.UserID_Add.ViewValue = Company_About.UserID_Add.CurrentValue
                    End If
                    Me.Conn.CloseTempDataReader()
                Else
                    Company_About.UserID_Add.ViewValue = DBNull.Value
                End If
                Company_About.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                Company_About.Date_Add.ViewValue = Company_About.Date_Add.CurrentValue
                ' Dates are shown in format 11, the same format that LoadFormValues and
                ' RestoreFormValues parse back.
                Company_About.Date_Add.ViewValue = ew_FormatDateTime(Company_About.Date_Add.ViewValue, 11)
                Company_About.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(Company_About.UserID_Edit.CurrentValue) Then
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Company_About.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk &= " AND "
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                    drWrk = Me.Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Company_About.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        Company_About.UserID_Edit.ViewValue = Company_About.UserID_Edit.CurrentValue
                    End If
                    Me.Conn.CloseTempDataReader()
                Else
                    Company_About.UserID_Edit.ViewValue = DBNull.Value
                End If
                Company_About.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                Company_About.Date_Edit.ViewValue = Company_About.Date_Edit.CurrentValue
                Company_About.Date_Edit.ViewValue = ew_FormatDateTime(Company_About.Date_Edit.ViewValue, 11)
                Company_About.Date_Edit.ViewCustomAttributes = ""

                ' CompanyID
                Company_About.CompanyID.LinkCustomAttributes = ""
                Company_About.CompanyID.HrefValue = ""
                Company_About.CompanyID.TooltipValue = ""

                ' Title_Unused
                Company_About.Title_Unused.LinkCustomAttributes = ""
                Company_About.Title_Unused.HrefValue = ""
                Company_About.Title_Unused.TooltipValue = ""

                ' Sort
                Company_About.Sort.LinkCustomAttributes = ""
                Company_About.Sort.HrefValue = ""
                Company_About.Sort.TooltipValue = ""

                ' Show
                Company_About.Show.LinkCustomAttributes = ""
                Company_About.Show.HrefValue = ""
                Company_About.Show.TooltipValue = ""

                ' ApplicationIDs
                Company_About.ApplicationIDs.LinkCustomAttributes = ""
                Company_About.ApplicationIDs.HrefValue = ""
                Company_About.ApplicationIDs.TooltipValue = ""

                ' UserID_Add
                Company_About.UserID_Add.LinkCustomAttributes = ""
                Company_About.UserID_Add.HrefValue = ""
                Company_About.UserID_Add.TooltipValue = ""

                ' Date_Add
                Company_About.Date_Add.LinkCustomAttributes = ""
                Company_About.Date_Add.HrefValue = ""
                Company_About.Date_Add.TooltipValue = ""

            ElseIf Company_About.RowType = EW_ROWTYPE_ADD Then ' Add row

                ' CompanyID
                Company_About.CompanyID.EditCustomAttributes = "class='Company'"
                ' In add rendering, CompanyID gets an option list of every company with CompanyID
                ' >= 0, ordered by name.
                sFilterWrk = ""
                sSqlWrk = "SELECT [CompanyID], [Name_Unused] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM [dbo].[Company]"
                sWhereWrk = ""
                sLookupTblFilter = "[CompanyID] >= 0"
                If ew_NotEmpty(sLookupTblFilter) Then
                    If sWhereWrk <> "" Then sWhereWrk &= " AND "
                    sWhereWrk &= "(" & sLookupTblFilter & ")"
                End If
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk &= " AND "
                    sWhereWrk &= "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                sSqlWrk &= " ORDER BY [Name_Unused] Asc"
                alwrk = Me.Conn.GetRows(sSqlWrk)
                ' A blank first option is inserted at position 0, with key 0 holding the empty
                ' value and key 1 the PleaseSelect phrase. This matches the value and caption
                ' layout of the rows returned by the query.
                alwrk.Insert(0, New System.Collections.Specialized.OrderedDictionary)
                CType(alwrk(0), System.Collections.Specialized.OrderedDictionary).Add("0", "")
                CType(alwrk(0), System.Collections.Specialized.OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                Company_About.CompanyID.EditValue = alwrk

                ' Title_Unused
                Company_About.Title_Unused.EditCustomAttributes = ""
                ' Free text is HTML-encoded before it becomes the input's edit value.
                Company_About.Title_Unused.EditValue = ew_HtmlEncode(Company_About.Title_Unused.CurrentValue)

                ' Sort
                Company_About.Sort.EditCustomAttributes = ""
                Company_About.Sort.EditValue = ew_HtmlEncode(Company_About.Sort.CurrentValue)

                ' Show
                Company_About.Show.EditCustomAttributes = ""
                alwrk = New ArrayList
                odwrk = New System.Collections.Specialized.OrderedDictionary
                ' Show offers two fixed options: value 1 with tag caption 1 or Yes, and value 0
                ' with tag caption 2 or No.
                odwrk.Add("0", "1")
                odwrk.Add("1", IIf(ew_NotEmpty(Company_About.Show.FldTagCaption(1)), Company_About.Show.FldTagCaption(1), "Yes"))
                alwrk.Add(odwrk)
                odwrk = New System.Collections.Specialized.OrderedDictionary
                odwrk.Add("0", "0")
                odwrk.Add("1", IIf(ew_NotEmpty(Company_About.Show.FldTagCaption(2)), Company_About.Show.FldTagCaption(2), "No"))
                alwrk.Add(odwrk)
                Company_About.Show.EditValue = alwrk

                ' ApplicationIDs
                Company_About.ApplicationIDs.EditCustomAttributes = ""
                sFilterWrk = ""
                ' ApplicationIDs offers only applications that pass the IsPaid, Show_About and
                ' CurrentParentUserID filters, the same ones used in the view branch.
                sSqlWrk = "SELECT DISTINCT dbo.Application.ApplicationID, dbo.Application.ApplicationName AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM dbo.Application INNER JOIN dbo.CompanyApplicationServices ON dbo.Application.ApplicationID = dbo.CompanyApplicationServices.ApplicationID"
                sWhereWrk = "(dbo.CompanyApplicationServices.IsPaid = 1)"
                sLookupTblFilter = "[Show_About] = 1 and [CompanyID] =" + CurrentParentUserID()
                If ew_NotEmpty(sLookupTblFilter) Then
                    If sWhereWrk <> "" Then sWhereWrk &= " AND "
                    sWhereWrk &= "(" & sLookupTblFilter & ")"
                End If
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk &= " AND "
                    sWhereWrk &= "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then sSqlWrk &= " WHERE " & sWhereWrk
                alwrk = Me.Conn.GetRows(sSqlWrk)
                Company_About.ApplicationIDs.EditValue = alwrk

                ' CompanyID
                Company_About.CompanyID.HrefValue = ""

                ' Title_Unused
                Company_About.Title_Unused.HrefValue = ""

                ' Sort
                Company_About.Sort.HrefValue = ""

                ' Show
                Company_About.Show.HrefValue = ""

                ' ApplicationIDs
                Company_About.ApplicationIDs.HrefValue = ""

                ' UserID_Add
                Company_About.UserID_Add.HrefValue = ""

                ' Date_Add
                Company_About.Date_Add.HrefValue = ""
            End If
            ' Field titles are set up only for input row types.
            If Company_About.RowType = EW_ROWTYPE_ADD OrElse Company_About.RowType = EW_ROWTYPE_EDIT OrElse Company_About.RowType = EW_ROWTYPE_SEARCH Then ' Add/Edit/Search row
                Company_About.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If Company_About.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                ' Row_Rendered runs for every row type except aggregate initialisation.
                Company_About.Row_Rendered()
            End If
        End Sub

        '
        ' Validate form
        '
        Function ValidateForm() As Boolean

            ' Initialize form error message
            gsFormError = ""

            ' gsFormError is a shared message string; each failed check appends to it through
            ' ew_AddMessage, and validity is decided at the end by whether it is still empty.
            ' CompanyID, Title_Unused and ApplicationIDs are required, and Sort must pass
            ' ew_CheckInteger.
            If ew_Empty(Company_About.CompanyID.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Company_About.CompanyID.FldCaption)
            End If
            If ew_Empty(Company_About.Title_Unused.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Company_About.Title_Unused.FldCaption)
            End If
            If Not ew_CheckInteger(Company_About.Sort.FormValue) Then
                ew_AddMessage(gsFormError, Company_About.Sort.FldErrMsg)
            End If
            If ew_Empty(Company_About.ApplicationIDs.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Company_About.ApplicationIDs.FldCaption)
            End If

            ' Validate detail grid
            If Company_About.CurrentDetailTable = "Company_AboutDictionary" AndAlso Company_AboutDictionary.DetailAdd Then
                ' When the dictionary detail grid is being added, a fresh grid object validates
                ' the posted grid rows and is disposed straight after. Its Boolean result is not
                ' read here; the outcome below depends on gsFormError and the custom hook.
                Company_AboutDictionary_grid = New cCompany_AboutDictionary_grid(Me.ParentPage)
                Company_AboutDictionary_grid.ValidateGridForm()
                Company_AboutDictionary_grid.Dispose()
            End If

            ' Return validate result
            Dim bValid As Boolean = ew_Empty(gsFormError)

            ' Call Form_CustomValidate event
            Dim sFormCustomError As String = ""
            ' AndAlso skips Form_CustomValidate once a built-in check has failed; otherwise the
            ' hook's verdict decides, and its error text is appended to gsFormError.
            bValid = bValid AndAlso Form_CustomValidate(sFormCustomError)
            ew_AddMessage(gsFormError, sFormCustomError)
            Return bValid
        End Function

        '
        ' Add record
        '
        Function AddRow(RsOld As System.Collections.Specialized.OrderedDictionary) As Boolean
            ' Builds the new row, lets Row_Inserting veto or edit it, inserts it and fetches the
            ' new key. When the dictionary detail is being added, it also inserts the grid rows.
            ' All of this shares one transaction only when a detail table is active.
            Dim bInsertRow As Boolean = False
            Dim rsnew As New System.Collections.Specialized.OrderedDictionary

            ' Begin transaction
            If ew_NotEmpty(Company_About.CurrentDetailTable) Then Me.Conn.BeginTrans()

            ' Field CompanyID
            Try
                ' Each editable field is written into rsnew through SetDbValue with DBNull as its
                ' default; Show is converted to Boolean first.
                Company_About.CompanyID.SetDbValue(rsnew, Company_About.CompanyID.CurrentValue, DBNull.Value, False)

                ' Field Title_Unused
                Company_About.Title_Unused.SetDbValue(rsnew, Company_About.Title_Unused.CurrentValue, DBNull.Value, False)

                ' Field Sort
                Company_About.Sort.SetDbValue(rsnew, Company_About.Sort.CurrentValue, DBNull.Value, False)

                ' Field Show
                Company_About.Show.SetDbValue(rsnew, ew_ConvertToBool(Company_About.Show.CurrentValue), DBNull.Value, False)

                ' Field ApplicationIDs
                Company_About.ApplicationIDs.SetDbValue(rsnew, Company_About.ApplicationIDs.CurrentValue, DBNull.Value, False)

                ' Field UserID_Add
                Company_About.UserID_Add.DbValue = CurrentUserID()
                ' UserID_Add and Date_Add are set from the current user and the current time,
                ' whatever was posted for them.
                rsnew("UserID_Add") = Company_About.UserID_Add.DbValue ' Get current Web user

                ' Field Date_Add
                Company_About.Date_Add.DbValue = ew_CurrentDateTime()
                rsnew("Date_Add") = Company_About.Date_Add.DbValue ' Get current Date Time
            Catch ex As Exception
                ' A failure while building rsnew rolls back the transaction, if one was opened,
                ' and reports the exception text.
                If ew_NotEmpty(Company_About.CurrentDetailTable) Then Me.Conn.RollbackTrans()
                FailureMessage = ex.Message
                Return False
            End Try

            ' Call Row Inserting event
            ' Variables are reference type, updates to rsnew will effect parameters

            If Company_About.Row_Inserting(RsOld, rsnew) Then
                ' The insert runs only if Row_Inserting returns True; an exception from Insert
                ' becomes the failure message instead of propagating.
                Try
                    ' Insert record
                    Company_About.Insert(rsnew)
                    bInsertRow = True
                Catch ex As Exception
                    FailureMessage = ex.Message
                    bInsertRow = False
                End Try
            Else
                ' A veto uses the table's CancelMessage when it is set, clearing it so it does not
                ' carry into later messages; otherwise it uses the generic InsertCancelled phrase.
                If Company_About.CancelMessage <> "" Then
                    FailureMessage = Company_About.CancelMessage
                    Company_About.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("InsertCancelled")
                End If
                bInsertRow = False
            End If

            ' Get insert id
            If bInsertRow Then
                ' The new identity is fetched from the connection right after the insert and
                ' stored both on the field and in rsnew, so Row_Inserted and the detail insert can
                ' see it.
                Company_About.AboutID.DbValue = Me.Conn.GetLastInsertId()
                rsnew("AboutID") = Company_About.AboutID.DbValue
            End If

            ' Insert detail records
            If bInsertRow Then
                If Company_About.CurrentDetailTable = "Company_AboutDictionary" AndAlso Company_AboutDictionary.DetailAdd Then
                    ' The detail grid is linked to the new master through the session value of its
                    ' AboutID, then inserted. Its result replaces bInsertRow, so a grid failure
                    ' makes the whole add fail.
                    Company_AboutDictionary.AboutID.SessionValue = Company_About.AboutID.CurrentValue
                    Company_AboutDictionary_grid = New cCompany_AboutDictionary_grid(Me.ParentPage)
                    bInsertRow = Company_AboutDictionary_grid.GridInsert()
                    Company_AboutDictionary_grid.Dispose()
                End If
            End If

            ' Commit/Rollback transaction
            If ew_NotEmpty(Company_About.CurrentDetailTable) Then
                ' With a detail table active, the master and detail inserts commit or roll back
                ' together. For example, if the master insert succeeds but GridInsert returns
                ' False, the transaction rolls back and AddRow returns False.
                If bInsertRow Then
                    Me.Conn.CommitTrans() ' Commit transaction
                Else
                    Me.Conn.RollbackTrans() ' Rollback transaction
                End If
            End If

            ' Call Row Inserted event
            If bInsertRow Then
                ' Row_Inserted runs only after a successful insert and receives the final row,
                ' including the new AboutID.
                Company_About.Row_Inserted(RsOld, rsnew)
            End If
            Return bInsertRow
        End Function

        '
        ' Set up detail parms based on QueryString
        '
        Sub SetUpDetailParms()

            Dim sDetailTblVar As String = ""
            ' Check QueryString parameters
            If HttpContext.Current.Request.QueryString("showdetail") IsNot Nothing Then
                ' A showdetail key in the query string, even with an empty value, replaces
                ' CurrentDetailTable; otherwise the previously stored detail table is kept.
                sDetailTblVar = ew_Get("showdetail")
                Company_About.CurrentDetailTable = sDetailTblVar
            Else
                sDetailTblVar = Company_About.CurrentDetailTable
            End If
            If ew_NotEmpty(sDetailTblVar) Then
                Select Case sDetailTblVar
                    Case "Company_AboutDictionary"
                        If Company_AboutDictionary Is Nothing Then ' Initialize detail table object
                            Company_AboutDictionary = New cCompany_AboutDictionary(Me)
                        End If
                        If Company_AboutDictionary.DetailAdd Then
                            ' Copy mode is chosen when CopyRecord is set, so the result depends on
                            ' CopyRecord having been decided first, which is why Page_Main calls
                            ' this again later.
                            If CopyRecord Then ' Copy record
                                Company_AboutDictionary.CurrentMode = "copy"
                            Else
                                Company_AboutDictionary.CurrentMode = "add"
                            End If
                            Company_AboutDictionary.CurrentAction = "gridadd"

                            ' Save current master table to detail table
                            Company_AboutDictionary.CurrentMasterTable = Company_About.TableVar
                            Company_AboutDictionary.StartRecordNumber = 1
                            ' The detail's AboutID is marked as a detail key and set to the
                            ' master's AboutID in both its current and session value, tying the
                            ' grid rows to this master; AddRow sets the session value again once
                            ' the inserted ID is known.
                            Company_AboutDictionary.AboutID.FldIsDetailKey = True
                            Company_AboutDictionary.AboutID.CurrentValue = Company_About.AboutID.CurrentValue
                            Company_AboutDictionary.AboutID.SessionValue = Company_AboutDictionary.AboutID.CurrentValue
                        End If
                End Select
            End If
        End Sub

        '
        ' Page_Load
        '
        Sub Page_Load()
        End Sub

        ' Page Unload event
        Sub Page_Unload()
        End Sub

        '
        ' Page Redirecting event
        '
        Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing event
        ' type = ""|"success"|"failure"
        Sub Message_Showing(ByRef msg As String, type As String)
        End Sub

        '
        ' Page Data Rendering event
        '
        Sub Page_DataRendering(ByRef header As String)
        End Sub

        '
        ' Page Data Rendered event
        '
        Sub Page_DataRendered(ByRef footer As String)
        End Sub

        '
        ' Form Custom Validate event
        '
        Function Form_CustomValidate(ByRef CustomError As String) As Boolean

            ' Return error message in CustomError
            Return True
        End Function
    End Class
End Class
