' Serves an admin page that edits one SiteManagement record, picked by the ID query-string value.
' When the outer page loads, it creates a cSiteManagement_edit object, which first checks login
' and edit rights. In Page_Main that object either loads the row and shows it (action I) or, when
' the form posts a_edit, reads the posted fields and the uploaded photo, validates them and writes
' them back through EditRow (action U). The table objects and the connection are shared with the
' outer page through ParentPage and are released in Page_Terminate, which also performs any
' redirect. Messages reach the next request through session keys that ShowMessage writes out and
' then clears.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Collections.Specialized

Partial Public Class SiteManagementedit
    Inherits AspNetMaker9_Travel_System_Centralized

    '
    ' Page class starts here
    '
    Public SiteManagement_edit As cSiteManagement_edit
    ''' <summary>
    ''' The order is fixed: Page_Init must run before Page_Main because it does the login and
    ''' permission checks and creates the ObjForm that Page_Main reads. The object is registered as
    ''' CurrentPage before Page_Init, so it is already the current page while those checks run and
    ''' while they may redirect.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        SiteManagement_edit = New cSiteManagement_edit(Me)
        CurrentPage = SiteManagement_edit
        SiteManagement_edit.Page_Init()
        ' Buffering the response lets Page_Terminate clear pending output before it sends a
        ' redirect.
        Response.Buffer = True
        ew_Header(False)
        SiteManagement_edit.Page_Main()
    End Sub
    ''' <summary>
    ''' Dispose routes to Page_Terminate with an empty URL, so a normal unload releases the
    ''' connection and table objects without redirecting. The Nothing check covers an unload where
    ''' Page_Load never assigned the object.
    ''' </summary>
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not SiteManagement_edit Is Nothing Then
            SiteManagement_edit.Dispose()
        End If
    End Sub

    '
    ' Page class
    '
    Public Class cSiteManagement_edit
        Inherits AspNetMaker9_Travel_System_Centralized.AspNetMakerPage
        Implements IDisposable

        Private RsWrk As System.Collections.ArrayList ' Recordset
        ''' <summary>
        ''' Scratch state for the user-name lookups in RenderRow; each lookup overwrites the filter,
        ''' where clause and SQL text and reuses the reader field.
        ''' </summary>
        Private drWrk As System.Data.Common.DbDataReader
        Private sSqlWrk As String 'SQL
        Private sWhereWrk As String 'Where
        Private sFilterWrk As String 'Filter
        Private arwrk As String()
        Private alwrk As System.Collections.ArrayList
        Private odwrk As System.Collections.Specialized.OrderedDictionary
        Private armultiwrk As String()

        ' Page Properties
        Public Property Message() As String
            Get
                ' Messages live in session state, so a message set before a redirect is still
                ' there when the next page calls ShowMessage.
                Return ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal v As String)
                ' The setter appends rather than replaces: ew_AddMessage adds v to the text
                ' already stored under the session key, so setting Message twice in one request
                ' keeps both parts until ShowMessage writes and clears them.
                Dim sMessage As String
                sMessage = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Message") = sMessage
            End Set
        End Property

        ''' <summary>
        ''' Same append-to-session pattern as Message, under its own key; validation errors, load
        ''' failures and EditRow errors all arrive here.
        ''' </summary>
        Public Property FailureMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(ByVal v As String)
                Dim sMessage As String
                sMessage = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Failure_Message") = sMessage
            End Set
        End Property

        ''' <summary>
        ''' Page_Main sets this after a successful update just before redirecting to ReturnUrl, so
        ''' whichever page shows messages next displays it.
        ''' </summary>
        Public Property SuccessMessage() As String
            Get
                Return ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(ByVal v As String)
                Dim sMessage As String
                sMessage = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(sMessage, v)
                ew_Session("Travel_System_Centralized_Success_Message") = sMessage
            End Set
        End Property

        ' Show message
        Public Sub ShowMessage()
            ' Each of the three kinds is first handed to Message_Showing, which receives the text
            ' ByRef and may change it. A kind is written, and its session key cleared, only when
            ' the text is still non-empty; if the hook blanks it, nothing is written and the
            ' session value stays in place.
            Dim sMessage As String
            sMessage = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" 'Clear message
            End If
            Dim sSuccessMessage As String
            sSuccessMessage = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" 'Clear message
            End If
            Dim sErrorMessage As String
            sErrorMessage = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" 'Clear message
            End If
        End Sub

        Public ReadOnly Property PageUrl() As String
            Get
                ' Builds the base URL for links back to this page and ends it in ? or & so callers
                ' can append parameters. With UseTokenInUrl on and a TableVar of X, the result is
                ' the current page followed by ?t=X&; otherwise it is the current page followed by
                ' ?.
                PageUrl = ew_CurrentPage() & "?"
                If Me.SiteManagement.UseTokenInUrl Then PageUrl &= "t=" & Me.SiteManagement.TableVar & "&"
                Return PageUrl
            End Get
        End Property

        ' Show Page Header
        Public PageHeader As String = ""
        ''' <summary>
        ''' PageHeader is copied into a local and passed ByRef to Page_DataRendering, so the hook
        ''' can change what is shown without changing PageHeader itself; the paragraph is written
        ''' only if the result is non-empty.
        ''' </summary>
        Public Sub ShowPageHeader()
            Dim sHeader As String
            sHeader = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        ' Show Page Footer
        Public PageFooter As String = ""
        ''' <summary>
        ''' Same pattern as the header, with Page_DataRendered as the hook that may change the
        ''' footer text.
        ''' </summary>
        Public Sub ShowPageFooter()
            Dim sFooter As String
            sFooter = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        ' Validate page request
        Public Function IsPageRequest() As Boolean
            ' With UseTokenInUrl on, a request belongs to this page only if its t value equals
            ' TableVar. The query-string check runs after the form check and overrides it whenever
            ' t is present, so ?t=Other fails even if the posted form carries the matching t; with
            ' neither present the result is False.
            If Me.SiteManagement.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If Not ObjForm Is Nothing Then
                    bPageRequest = (Me.SiteManagement.TableVar = ObjForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then
                    bPageRequest = (Me.SiteManagement.TableVar = ew_Get("t"))
                End If
                Return bPageRequest
            Else
                Return True
            End If
        End Function

        ' -----------------------------------------
        ' -- Top Block Begin (Table Level) --

        Public DbMasterFilter As String
        Public DbDetailFilter As String

        ' -- Top Block End (Table Level) --
        ' -------------------------------------

        Public ReadOnly Property AspNetPage() As SiteManagementedit
            Get
                ' Casts the saved parent to the concrete page type; the constructor sets
                ' m_ParentPage from the page that created this object.
                Return CType(m_ParentPage, SiteManagementedit)
            End Get
        End Property

        '
        ' Table object (for SiteManagement)
        '
        Public Overloads Property SiteManagement() As cSiteManagement
            Get
                ' The table object is stored on the parent page, not here, so this page object and
                ' the outer page work on the same cSiteManagement instance; the constructor
                ' creates one only when the parent has none yet.
                Return ParentPage.SiteManagement
            End Get
            Set(ByVal Value As cSiteManagement)
                ParentPage.SiteManagement = Value
            End Set
        End Property
        Public Overloads Property Users() As cUsers
            Get
                ' Shared with the parent in the same way as SiteManagement, and disposed alongside
                ' it in Page_Terminate.
                Return ParentPage.Users
            End Get
            Set(ByVal Value As cUsers)
                ParentPage.Users = Value
            End Set
        End Property

        '
        ' Page class constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' Sets the identity fields the base page uses (page ID edit, object and type names),
            ' then makes sure the language, table and Users objects and the connection exist,
            ' reusing any the parent already holds. m_Table and CurrentTable both end up pointing
            ' at the SiteManagement table object that the rest of this class works through.
            MyBase.New()

            ' Initialize
            m_ParentPage = APage ' Save parent
            m_Page = Me    'Save page reference (for table object Page property)
            m_PageID = "edit"
            m_PageObjName = "SiteManagement_edit"
            m_PageObjTypeName = "cSiteManagement_edit"

            ' Language object
            If Me.Language Is Nothing Then Me.Language = New cLanguage(Me)

            ' Table object (SiteManagement)
            If SiteManagement Is Nothing Then SiteManagement = New cSiteManagement(Me)

            ' Users object (for lookup only)
            If Users Is Nothing Then Users = New cUsers(Me)

            '  Table Name
            m_TableName = "SiteManagement"

            ' Setup table object
            m_Table = SiteManagement
            CurrentTable = SiteManagement

            ' Open connection
            If Conn Is Nothing Then Conn = New cConnection()

        End Sub

        '
        ' Page_Init
        '
        Public Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' An automatic login is tried before giving up; a user still not logged in has the
            ' current URL saved and is sent to login.aspx. Because Page_Terminate redirects with
            ' Response.Redirect, which ends the request, the later checks run only for a logged-in
            ' user.
            If Not Security.IsLoggedIn Then Security.AutoLogin()
            If Not Security.IsLoggedIn Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' Permissions for this table are loaded between the Loading and Loaded hooks, and the
            ' login state is checked again once they are in place.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(Me.TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' A logged-in user without edit rights goes to the list page instead of the login
            ' page, with the URL saved first.
            If Not Security.CanEdit Then
                Security.SaveLastUrl()
                Page_Terminate("SiteManagementlist.aspx")
            End If
            ' The user ID is loaded only for a logged-in user, between its own pair of hooks;
            ' ObjForm is created only after all checks have passed.
            Security.UserID_Loading()
            If Security.IsLoggedIn Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create Form object
            ObjForm = New cFormObj()

            ' Page Load event
            ParentPage.Page_Loading()
            ' The empty Page_Load hook below runs after the parent's Page_Loading and after
            ' ObjForm exists, so code placed there can already read posted values.
            Page_Load()

        End Sub

        '
        ' Page Unload event
        '
        Sub Dispose() Implements System.IDisposable.Dispose
            Page_Terminate("")
        End Sub

        '
        ' Page_Terminate
        '
        Sub Page_Terminate(ByVal url As String)
            ' Runs the unload hooks first, then lets Page_Redirecting change the target, since it
            ' takes url ByRef. The connection and both table objects are disposed before any
            ' redirect, and an empty URL, as Dispose and GetUploadFiles pass, only cleans up.
            Page_Unload()
            ParentPage.Page_Unloaded()
            Page_Redirecting(url)

            ' Dispose objects
            Conn.Dispose()
            SiteManagement.Dispose()
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(url) Then
                ' Response.Clear drops the buffered output so only the redirect reaches the
                ' browser; Response.Redirect with a single argument also ends the request, so code
                ' after a redirecting Page_Terminate call does not run.
                System.Web.HttpContext.Current.Response.Clear()
                System.Web.HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        ' -- Page Run.
        '
        Public Sub Page_Main()
            ' On a first visit with ?ID=5, ID is set from the query string, no a_edit is posted,
            ' so the action becomes I, LoadRow fetches row 5 and the record renders as an edit
            ' form. On a postback, the form's a_edit value (U for an update) becomes the action,
            ' and the posted fields are loaded and validated.
            If ew_Get("ID") <> "" Then
                SiteManagement.ID.QueryStringValue = ew_Get("ID")
            End If
            If ObjForm.GetValue("a_edit") <> "" Then
                SiteManagement.CurrentAction = ObjForm.GetValue("a_edit") ' Get action
                LoadFormValues() ' Get form values

                ' Validate form
                If Not ValidateForm() Then
                    ' A validation failure clears the action so the Select below matches no case,
                    ' copies gsFormError into the failure message, and restores the posted values
                    ' over the reloaded row so the user sees what they entered.
                    SiteManagement.CurrentAction = "" ' Form error, reset action
                    FailureMessage = gsFormError
                    SiteManagement.EventCancelled = True ' Event cancelled
                    RestoreFormValues()
                End If
            Else
                SiteManagement.CurrentAction = "I" ' Display record
            End If

            ' Check if valid key
            If ew_Empty(SiteManagement.ID.CurrentValue) Then
                Page_Terminate("SiteManagementlist.aspx") ' Invalid key, return to list
            End If

            ' Perform action based on action code
            Select Case SiteManagement.CurrentAction
                ' The failure message is stored in session before the redirect, so the list page
                ' can show why the user was sent back.
                Case "I" ' Get a record to display
                    If Not LoadRow() Then ' Load record based on key
                        FailureMessage = Language.Phrase("NoRecord") ' No record found
                        Page_Terminate("SiteManagementlist.aspx") ' No matching record, return to list
                    End If
                Case "U"
                    ' SendEmail is set before EditRow so the table object has it during the
                    ' update. On success the message is stored and the user returns to ReturnUrl;
                    ' on failure EditRow has already set FailureMessage, and the posted values are
                    ' restored for redisplay.
                    SiteManagement.SendEmail = True ' Send email on update success
                    If EditRow() Then ' Update record based on key
                        SuccessMessage = Language.Phrase("UpdateSuccess") ' Update success
                        Page_Terminate(SiteManagement.ReturnUrl) ' Return to previous page
                    Else
                        SiteManagement.EventCancelled = True ' Event cancelled
                        RestoreFormValues() ' Restore form values if update failed
                    End If
            End Select

            ' Render the record
            SiteManagement.RowType = EW_ROWTYPE_EDIT ' Render as EDIT
            ' Every path that reaches here renders in edit mode; attributes are reset first so
            ' nothing from an earlier render carries over, then RenderRow fills the edit values.
            SiteManagement.ResetAttrs()
            RenderRow()
        End Sub

        ' -- Get upload files Regular
        '
        Sub GetUploadFiles()
            ' a_confirm is read at form index 0, so the current ObjForm.Index is saved and put
            ' back, and the photo upload is then bound to that restored index.
            Dim index As Integer = ObjForm.Index
            ObjForm.Index = 0
            Dim confirmPage As Boolean = ew_NotEmpty(ObjForm.GetValue("a_confirm"))
            ObjForm.Index = index

            ' Get upload data
            ' Photo
            SiteManagement.Photo.Upload.Index = ObjForm.Index
            ' The stored database file name is restored from session first. On a confirm post the
            ' whole upload state also comes from session; otherwise the posted file is read and
            ' its state saved to session so a later request can restore it.
            SiteManagement.Photo.Upload.RestoreDbFromSession()
            If confirmPage Then
                SiteManagement.Photo.Upload.RestoreFromSession()
            Else
                SiteManagement.Photo.Upload.SetForm(ObjForm)
                ' If the upload cannot be read, its message is written straight into the response,
                ' resources are released through Page_Terminate, and ew_End is called.
                If Not SiteManagement.Photo.Upload.UploadFile() Then
                    ew_Write(SiteManagement.Photo.Upload.Message)
                    Page_Terminate("")
                    ew_End()
                End If
                SiteManagement.Photo.Upload.SaveToSession()
                ' The photo's current value becomes the uploaded file name, the same name
                ' ValidateForm and EditRow go on to check.
                SiteManagement.Photo.CurrentValue = SiteManagement.Photo.Upload.FileName
            End If
        End Sub

        ' Load form values
        Sub LoadFormValues()

            ' Load from form
            GetUploadFiles()

            ' Check field name 'TitleAR' first before field var 'x_TitleAR'
            If Not SiteManagement.TitleAR.FldIsDetailKey Then
                ' Each field is taken from its x_-prefixed form variable unless it is marked as a
                ' detail key, in which case the posted value is ignored. The photo is not read
                ' here because GetUploadFiles, called just above, handles it.
                SiteManagement.TitleAR.FormValue = ObjForm.GetValue("x_TitleAR")
            End If

            ' Check field name 'TitleEN' first before field var 'x_TitleEN'
            If Not SiteManagement.TitleEN.FldIsDetailKey Then
                SiteManagement.TitleEN.FormValue = ObjForm.GetValue("x_TitleEN")
            End If

            ' Check field name 'DescriptionAR' first before field var 'x_DescriptionAR'
            If Not SiteManagement.DescriptionAR.FldIsDetailKey Then
                SiteManagement.DescriptionAR.FormValue = ObjForm.GetValue("x_DescriptionAR")
            End If

            ' Check field name 'DescriptionEN' first before field var 'x_DescriptionEN'
            If Not SiteManagement.DescriptionEN.FldIsDetailKey Then
                SiteManagement.DescriptionEN.FormValue = ObjForm.GetValue("x_DescriptionEN")
            End If

            ' Check field name 'CaptionAR' first before field var 'x_CaptionAR'
            If Not SiteManagement.CaptionAR.FldIsDetailKey Then
                SiteManagement.CaptionAR.FormValue = ObjForm.GetValue("x_CaptionAR")
            End If

            ' Check field name 'CaptionEN' first before field var 'x_CaptionEN'
            If Not SiteManagement.CaptionEN.FldIsDetailKey Then
                SiteManagement.CaptionEN.FormValue = ObjForm.GetValue("x_CaptionEN")
            End If

            ' Check field name 'URLTitleAR' first before field var 'x_URLTitleAR'
            If Not SiteManagement.URLTitleAR.FldIsDetailKey Then
                SiteManagement.URLTitleAR.FormValue = ObjForm.GetValue("x_URLTitleAR")
            End If

            ' Check field name 'URLTitleEN' first before field var 'x_URLTitleEN'
            If Not SiteManagement.URLTitleEN.FldIsDetailKey Then
                SiteManagement.URLTitleEN.FormValue = ObjForm.GetValue("x_URLTitleEN")
            End If

            ' Check field name 'BrowserTitleAR' first before field var 'x_BrowserTitleAR'
            If Not SiteManagement.BrowserTitleAR.FldIsDetailKey Then
                SiteManagement.BrowserTitleAR.FormValue = ObjForm.GetValue("x_BrowserTitleAR")
            End If

            ' Check field name 'BrowserTitleEN' first before field var 'x_BrowserTitleEN'
            If Not SiteManagement.BrowserTitleEN.FldIsDetailKey Then
                SiteManagement.BrowserTitleEN.FormValue = ObjForm.GetValue("x_BrowserTitleEN")
            End If

            ' Check field name 'MetaKeywordAR' first before field var 'x_MetaKeywordAR'
            If Not SiteManagement.MetaKeywordAR.FldIsDetailKey Then
                SiteManagement.MetaKeywordAR.FormValue = ObjForm.GetValue("x_MetaKeywordAR")
            End If

            ' Check field name 'MetaKeywordEN' first before field var 'x_MetaKeywordEN'
            If Not SiteManagement.MetaKeywordEN.FldIsDetailKey Then
                SiteManagement.MetaKeywordEN.FormValue = ObjForm.GetValue("x_MetaKeywordEN")
            End If

            ' Check field name 'MetaDescriptionAR' first before field var 'x_MetaDescriptionAR'
            If Not SiteManagement.MetaDescriptionAR.FldIsDetailKey Then
                SiteManagement.MetaDescriptionAR.FormValue = ObjForm.GetValue("x_MetaDescriptionAR")
            End If

            ' Check field name 'MetaDescriptionEN' first before field var 'x_MetaDescriptionEN'
            If Not SiteManagement.MetaDescriptionEN.FldIsDetailKey Then
                SiteManagement.MetaDescriptionEN.FormValue = ObjForm.GetValue("x_MetaDescriptionEN")
            End If

            ' Check field name 'SortAR' first before field var 'x_SortAR'
            If Not SiteManagement.SortAR.FldIsDetailKey Then
                SiteManagement.SortAR.FormValue = ObjForm.GetValue("x_SortAR")
            End If

            ' Check field name 'SortEN' first before field var 'x_SortEN'
            If Not SiteManagement.SortEN.FldIsDetailKey Then
                SiteManagement.SortEN.FormValue = ObjForm.GetValue("x_SortEN")
            End If

            ' Check field name 'ViewsAR' first before field var 'x_ViewsAR'
            If Not SiteManagement.ViewsAR.FldIsDetailKey Then
                ' ViewsAR and ViewsEN, like UserID_Add and Date_Add below, are loaded for
                ' redisplay, but EditRow does not write them back.
                SiteManagement.ViewsAR.FormValue = ObjForm.GetValue("x_ViewsAR")
            End If

            ' Check field name 'ViewsEN' first before field var 'x_ViewsEN'
            If Not SiteManagement.ViewsEN.FldIsDetailKey Then
                SiteManagement.ViewsEN.FormValue = ObjForm.GetValue("x_ViewsEN")
            End If

            ' Check field name 'UserID_Add' first before field var 'x_UserID_Add'
            If Not SiteManagement.UserID_Add.FldIsDetailKey Then
                SiteManagement.UserID_Add.FormValue = ObjForm.GetValue("x_UserID_Add")
            End If

            ' Check field name 'Date_Add' first before field var 'x_Date_Add'
            If Not SiteManagement.Date_Add.FldIsDetailKey Then
                SiteManagement.Date_Add.FormValue = ObjForm.GetValue("x_Date_Add")
                ' The date is converted back with format code 11 only when the field was posted,
                ' so an absent field skips the conversion; RenderRow formats dates with the same
                ' code.
                If ObjForm.HasValue("x_Date_Add") Then
                    SiteManagement.Date_Add.CurrentValue = ew_UnformatDateTime(SiteManagement.Date_Add.CurrentValue, 11)
                End If
            End If

            ' Check field name 'UserID_Edit' first before field var 'x_UserID_Edit'
            If Not SiteManagement.UserID_Edit.FldIsDetailKey Then
                ' UserID_Edit and Date_Edit are read from the form too, but EditRow overwrites
                ' both with the current user and time before saving.
                SiteManagement.UserID_Edit.FormValue = ObjForm.GetValue("x_UserID_Edit")
            End If

            ' Check field name 'Date_Edit' first before field var 'x_Date_Edit'
            If Not SiteManagement.Date_Edit.FldIsDetailKey Then
                SiteManagement.Date_Edit.FormValue = ObjForm.GetValue("x_Date_Edit")
                If ObjForm.HasValue("x_Date_Edit") Then
                    SiteManagement.Date_Edit.CurrentValue = ew_UnformatDateTime(SiteManagement.Date_Edit.CurrentValue, 11)
                End If
            End If

            ' Check field name 'ID' first before field var 'x_ID'
            If Not SiteManagement.ID.FldIsDetailKey Then
                ' On a postback the key comes from here; Page_Main checks it as soon as this
                ' method returns.
                SiteManagement.ID.FormValue = ObjForm.GetValue("x_ID")
            End If
        End Sub

        ' Restore form values
        Public Sub RestoreFormValues()
            ' LoadRow runs first so that anything the form does not post, such as the photo's
            ' stored file name, holds database values; the posted values are then copied over the
            ' current values. Unlike LoadFormValues, this unformats both date fields without
            ' checking whether they were posted.
            LoadRow()
            SiteManagement.TitleAR.CurrentValue = SiteManagement.TitleAR.FormValue
            SiteManagement.TitleEN.CurrentValue = SiteManagement.TitleEN.FormValue
            SiteManagement.DescriptionAR.CurrentValue = SiteManagement.DescriptionAR.FormValue
            SiteManagement.DescriptionEN.CurrentValue = SiteManagement.DescriptionEN.FormValue
            SiteManagement.CaptionAR.CurrentValue = SiteManagement.CaptionAR.FormValue
            SiteManagement.CaptionEN.CurrentValue = SiteManagement.CaptionEN.FormValue
            SiteManagement.URLTitleAR.CurrentValue = SiteManagement.URLTitleAR.FormValue
            SiteManagement.URLTitleEN.CurrentValue = SiteManagement.URLTitleEN.FormValue
            SiteManagement.BrowserTitleAR.CurrentValue = SiteManagement.BrowserTitleAR.FormValue
            SiteManagement.BrowserTitleEN.CurrentValue = SiteManagement.BrowserTitleEN.FormValue
            SiteManagement.MetaKeywordAR.CurrentValue = SiteManagement.MetaKeywordAR.FormValue
            SiteManagement.MetaKeywordEN.CurrentValue = SiteManagement.MetaKeywordEN.FormValue
            SiteManagement.MetaDescriptionAR.CurrentValue = SiteManagement.MetaDescriptionAR.FormValue
            SiteManagement.MetaDescriptionEN.CurrentValue = SiteManagement.MetaDescriptionEN.FormValue
            SiteManagement.SortAR.CurrentValue = SiteManagement.SortAR.FormValue
            SiteManagement.SortEN.CurrentValue = SiteManagement.SortEN.FormValue
            SiteManagement.ViewsAR.CurrentValue = SiteManagement.ViewsAR.FormValue
            SiteManagement.ViewsEN.CurrentValue = SiteManagement.ViewsEN.FormValue
            SiteManagement.UserID_Add.CurrentValue = SiteManagement.UserID_Add.FormValue
            SiteManagement.Date_Add.CurrentValue = SiteManagement.Date_Add.FormValue
            SiteManagement.Date_Add.CurrentValue = ew_UnformatDateTime(SiteManagement.Date_Add.CurrentValue, 11)
            SiteManagement.UserID_Edit.CurrentValue = SiteManagement.UserID_Edit.FormValue
            SiteManagement.Date_Edit.CurrentValue = SiteManagement.Date_Edit.FormValue
            SiteManagement.Date_Edit.CurrentValue = ew_UnformatDateTime(SiteManagement.Date_Edit.CurrentValue, 11)
            SiteManagement.ID.CurrentValue = SiteManagement.ID.FormValue
        End Sub

        ' Load row based on key values
        Public Function LoadRow() As Boolean
            ' KeyFilter is built from the ID field; Row_Selecting may rewrite it before it becomes
            ' CurrentFilter and goes into SiteManagement.SQL. Any exception returns False, as a
            ' missing row does, and the Finally block closes the temporary reader on every path,
            ' including the early returns.
            Dim drRow As SqlDataReader = Nothing
            Dim sFilter As String = SiteManagement.KeyFilter

            ' Call Row Selecting event
            SiteManagement.Row_Selecting(sFilter)
            SiteManagement.CurrentFilter = sFilter
            Dim sSql As String = SiteManagement.SQL
            Try
                drRow = Conn.GetTempDataReader(sSql)
                If Not drRow.Read Then
                    Return False
                End If
                LoadRowValues(drRow) ' Load row values
            Catch
                Return False
            Finally
                Conn.CloseTempDataReader()
            End Try
            Return True
        End Function

        ' Load row values
        Public Sub LoadRowValues(ByRef dr As SqlDataReader)
            ' A Nothing reader leaves every field unchanged.
            If dr Is Nothing Then
                Exit Sub
            End If

            ' Call Row Selected event
            Dim rs As OrderedDictionary = Conn.GetRow(dr)
            ' The row becomes a name-to-value dictionary that is passed to Row_Selected before the
            ' fields are filled from it. The stored photo name goes into Photo.Upload.DbValue, not
            ' Photo.DbValue, because that is where RenderRow and EditRow look for the existing
            ' file.
            SiteManagement.Row_Selected(rs)
            SiteManagement.ID.DbValue = rs("ID")
            SiteManagement.TitleAR.DbValue = rs("TitleAR")
            SiteManagement.TitleEN.DbValue = rs("TitleEN")
            SiteManagement.DescriptionAR.DbValue = rs("DescriptionAR")
            SiteManagement.DescriptionEN.DbValue = rs("DescriptionEN")
            SiteManagement.Photo.Upload.DbValue = rs("Photo")
            SiteManagement.CaptionAR.DbValue = rs("CaptionAR")
            SiteManagement.CaptionEN.DbValue = rs("CaptionEN")
            SiteManagement.URLTitleAR.DbValue = rs("URLTitleAR")
            SiteManagement.URLTitleEN.DbValue = rs("URLTitleEN")
            SiteManagement.BrowserTitleAR.DbValue = rs("BrowserTitleAR")
            SiteManagement.BrowserTitleEN.DbValue = rs("BrowserTitleEN")
            SiteManagement.MetaKeywordAR.DbValue = rs("MetaKeywordAR")
            SiteManagement.MetaKeywordEN.DbValue = rs("MetaKeywordEN")
            SiteManagement.MetaDescriptionAR.DbValue = rs("MetaDescriptionAR")
            SiteManagement.MetaDescriptionEN.DbValue = rs("MetaDescriptionEN")
            SiteManagement.SortAR.DbValue = rs("SortAR")
            SiteManagement.SortEN.DbValue = rs("SortEN")
            SiteManagement.ViewsAR.DbValue = rs("ViewsAR")
            SiteManagement.ViewsEN.DbValue = rs("ViewsEN")
            SiteManagement.UserID_Add.DbValue = rs("UserID_Add")
            SiteManagement.Date_Add.DbValue = rs("Date_Add")
            SiteManagement.UserID_Edit.DbValue = rs("UserID_Edit")
            SiteManagement.Date_Edit.DbValue = rs("Date_Edit")
        End Sub

        ' Render row values based on field settings
        Public Sub RenderRow()

            ' Call Row Rendering event
            SiteManagement.Row_Rendering()

            ' Page_Main sets RowType to EW_ROWTYPE_EDIT before calling, so on this page the edit
            ' branch is the one that runs. The view branch copies current values into view values,
            ' turns user IDs into names and formats dates.
            If SiteManagement.RowType = EW_ROWTYPE_VIEW Then  ' View row

                ' TitleAR
                SiteManagement.TitleAR.ViewValue = SiteManagement.TitleAR.CurrentValue
                SiteManagement.TitleAR.ViewCustomAttributes = ""

                ' TitleEN
                SiteManagement.TitleEN.ViewValue = SiteManagement.TitleEN.CurrentValue
                SiteManagement.TitleEN.ViewCustomAttributes = ""

                ' DescriptionAR
                SiteManagement.DescriptionAR.ViewValue = SiteManagement.DescriptionAR.CurrentValue
                SiteManagement.DescriptionAR.ViewCustomAttributes = ""

                ' DescriptionEN
                SiteManagement.DescriptionEN.ViewValue = SiteManagement.DescriptionEN.CurrentValue
                SiteManagement.DescriptionEN.ViewCustomAttributes = ""

                ' Photo
                If Not IsDBNull(SiteManagement.Photo.Upload.DbValue) Then
                    ' A stored file name becomes the view value, while a DBNull name shows as
                    ' empty text.
                    SiteManagement.Photo.ViewValue = SiteManagement.Photo.Upload.DbValue
                Else
                    SiteManagement.Photo.ViewValue = ""
                End If
                SiteManagement.Photo.ViewCustomAttributes = ""

                ' CaptionAR
                SiteManagement.CaptionAR.ViewValue = SiteManagement.CaptionAR.CurrentValue
                SiteManagement.CaptionAR.ViewCustomAttributes = ""

                ' CaptionEN
                SiteManagement.CaptionEN.ViewValue = SiteManagement.CaptionEN.CurrentValue
                SiteManagement.CaptionEN.ViewCustomAttributes = ""

                ' URLTitleAR
                SiteManagement.URLTitleAR.ViewValue = SiteManagement.URLTitleAR.CurrentValue
                SiteManagement.URLTitleAR.ViewCustomAttributes = ""

                ' URLTitleEN
                SiteManagement.URLTitleEN.ViewValue = SiteManagement.URLTitleEN.CurrentValue
                SiteManagement.URLTitleEN.ViewCustomAttributes = ""

                ' BrowserTitleAR
                SiteManagement.BrowserTitleAR.ViewValue = SiteManagement.BrowserTitleAR.CurrentValue
                SiteManagement.BrowserTitleAR.ViewCustomAttributes = ""

                ' BrowserTitleEN
                SiteManagement.BrowserTitleEN.ViewValue = SiteManagement.BrowserTitleEN.CurrentValue
                SiteManagement.BrowserTitleEN.ViewCustomAttributes = ""

                ' MetaKeywordAR
                SiteManagement.MetaKeywordAR.ViewValue = SiteManagement.MetaKeywordAR.CurrentValue
                SiteManagement.MetaKeywordAR.ViewCustomAttributes = ""

                ' MetaKeywordEN
                SiteManagement.MetaKeywordEN.ViewValue = SiteManagement.MetaKeywordEN.CurrentValue
                SiteManagement.MetaKeywordEN.ViewCustomAttributes = ""

                ' MetaDescriptionAR
                SiteManagement.MetaDescriptionAR.ViewValue = SiteManagement.MetaDescriptionAR.CurrentValue
                SiteManagement.MetaDescriptionAR.ViewCustomAttributes = ""

                ' MetaDescriptionEN
                SiteManagement.MetaDescriptionEN.ViewValue = SiteManagement.MetaDescriptionEN.CurrentValue
                SiteManagement.MetaDescriptionEN.ViewCustomAttributes = ""

                ' SortAR
                SiteManagement.SortAR.ViewValue = SiteManagement.SortAR.CurrentValue
                SiteManagement.SortAR.ViewCustomAttributes = ""

                ' SortEN
                SiteManagement.SortEN.ViewValue = SiteManagement.SortEN.CurrentValue
                SiteManagement.SortEN.ViewCustomAttributes = ""

                ' ViewsAR
                SiteManagement.ViewsAR.ViewValue = SiteManagement.ViewsAR.CurrentValue
                SiteManagement.ViewsAR.ViewCustomAttributes = ""

                ' ViewsEN
                SiteManagement.ViewsEN.ViewValue = SiteManagement.ViewsEN.CurrentValue
                SiteManagement.ViewsEN.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(SiteManagement.UserID_Add.CurrentValue) Then
                    ' For a UserID_Add of 7 this builds SELECT [FullName] FROM [dbo].[Users] WHERE
                    ' ([UserID] = 7), after passing the value through ew_AdjustSql. If no user
                    ' matches, the raw ID is shown; an empty ID skips the query and yields a
                    ' DBNull view value.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(SiteManagement.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        SiteManagement.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        SiteManagement.UserID_Add.ViewValue = SiteManagement.UserID_Add.CurrentValue
                    End If
                    ' The temporary reader is closed right after the single read, before the
                    ' UserID_Edit lookup opens another one.
                    Conn.CloseTempDataReader()
                Else
                    SiteManagement.UserID_Add.ViewValue = System.DBNull.Value
                End If
                SiteManagement.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                SiteManagement.Date_Add.ViewValue = SiteManagement.Date_Add.CurrentValue
                ' Formatted with code 11, the same code LoadFormValues uses to parse the posted
                ' date back.
                SiteManagement.Date_Add.ViewValue = ew_FormatDateTime(SiteManagement.Date_Add.ViewValue, 11)
                SiteManagement.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(SiteManagement.UserID_Edit.CurrentValue) Then
                    ' Same lookup and fallbacks as UserID_Add, driven by UserID_Edit.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(SiteManagement.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        SiteManagement.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        SiteManagement.UserID_Edit.ViewValue = SiteManagement.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    SiteManagement.UserID_Edit.ViewValue = System.DBNull.Value
                End If
                SiteManagement.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                SiteManagement.Date_Edit.ViewValue = SiteManagement.Date_Edit.CurrentValue
                SiteManagement.Date_Edit.ViewValue = ew_FormatDateTime(SiteManagement.Date_Edit.ViewValue, 11)
                SiteManagement.Date_Edit.ViewCustomAttributes = ""

                ' TitleAR
                SiteManagement.TitleAR.LinkCustomAttributes = ""
                SiteManagement.TitleAR.HrefValue = ""
                SiteManagement.TitleAR.TooltipValue = ""

                ' TitleEN
                SiteManagement.TitleEN.LinkCustomAttributes = ""
                SiteManagement.TitleEN.HrefValue = ""
                SiteManagement.TitleEN.TooltipValue = ""

                ' DescriptionAR
                SiteManagement.DescriptionAR.LinkCustomAttributes = ""
                SiteManagement.DescriptionAR.HrefValue = ""
                SiteManagement.DescriptionAR.TooltipValue = ""

                ' DescriptionEN
                SiteManagement.DescriptionEN.LinkCustomAttributes = ""
                SiteManagement.DescriptionEN.HrefValue = ""
                SiteManagement.DescriptionEN.TooltipValue = ""

                ' Photo
                SiteManagement.Photo.LinkCustomAttributes = ""
                If Not IsDBNull(SiteManagement.Photo.Upload.DbValue) Then
                    ' The link is the upload folder path followed by the view value, or by the
                    ' current value when the view value is empty; it opens in a new window, and
                    ' when Export is set it is converted with ew_ConvertFullUrl.
                    SiteManagement.Photo.HrefValue = ew_UploadPathEx(False, SiteManagement.Photo.UploadPath) & IIf(ew_NotEmpty(SiteManagement.Photo.ViewValue), Convert.ToString(SiteManagement.Photo.ViewValue), Convert.ToString(SiteManagement.Photo.CurrentValue)) ' Add prefix/suffix
                    SiteManagement.Photo.LinkAttrs("target") = "_blank"
                    If SiteManagement.Export <> "" Then SiteManagement.Photo.HrefValue = ew_ConvertFullUrl(Convert.ToString(SiteManagement.Photo.HrefValue))
                Else
                    SiteManagement.Photo.HrefValue = ""
                End If
                SiteManagement.Photo.TooltipValue = ""

                ' CaptionAR
                SiteManagement.CaptionAR.LinkCustomAttributes = ""
                SiteManagement.CaptionAR.HrefValue = ""
                SiteManagement.CaptionAR.TooltipValue = ""

                ' CaptionEN
                SiteManagement.CaptionEN.LinkCustomAttributes = ""
                SiteManagement.CaptionEN.HrefValue = ""
                SiteManagement.CaptionEN.TooltipValue = ""

                ' URLTitleAR
                SiteManagement.URLTitleAR.LinkCustomAttributes = ""
                SiteManagement.URLTitleAR.HrefValue = ""
                SiteManagement.URLTitleAR.TooltipValue = ""

                ' URLTitleEN
                SiteManagement.URLTitleEN.LinkCustomAttributes = ""
                SiteManagement.URLTitleEN.HrefValue = ""
                SiteManagement.URLTitleEN.TooltipValue = ""

                ' BrowserTitleAR
                SiteManagement.BrowserTitleAR.LinkCustomAttributes = ""
                SiteManagement.BrowserTitleAR.HrefValue = ""
                SiteManagement.BrowserTitleAR.TooltipValue = ""

                ' BrowserTitleEN
                SiteManagement.BrowserTitleEN.LinkCustomAttributes = ""
                SiteManagement.BrowserTitleEN.HrefValue = ""
                SiteManagement.BrowserTitleEN.TooltipValue = ""

                ' MetaKeywordAR
                SiteManagement.MetaKeywordAR.LinkCustomAttributes = ""
                SiteManagement.MetaKeywordAR.HrefValue = ""
                SiteManagement.MetaKeywordAR.TooltipValue = ""

                ' MetaKeywordEN
                SiteManagement.MetaKeywordEN.LinkCustomAttributes = ""
                SiteManagement.MetaKeywordEN.HrefValue = ""
                SiteManagement.MetaKeywordEN.TooltipValue = ""

                ' MetaDescriptionAR
                SiteManagement.MetaDescriptionAR.LinkCustomAttributes = ""
                SiteManagement.MetaDescriptionAR.HrefValue = ""
                SiteManagement.MetaDescriptionAR.TooltipValue = ""

                ' MetaDescriptionEN
                SiteManagement.MetaDescriptionEN.LinkCustomAttributes = ""
                SiteManagement.MetaDescriptionEN.HrefValue = ""
                SiteManagement.MetaDescriptionEN.TooltipValue = ""

                ' SortAR
                SiteManagement.SortAR.LinkCustomAttributes = ""
                SiteManagement.SortAR.HrefValue = ""
                SiteManagement.SortAR.TooltipValue = ""

                ' SortEN
                SiteManagement.SortEN.LinkCustomAttributes = ""
                SiteManagement.SortEN.HrefValue = ""
                SiteManagement.SortEN.TooltipValue = ""

                ' ViewsAR
                SiteManagement.ViewsAR.LinkCustomAttributes = ""
                SiteManagement.ViewsAR.HrefValue = ""
                SiteManagement.ViewsAR.TooltipValue = ""

                ' ViewsEN
                SiteManagement.ViewsEN.LinkCustomAttributes = ""
                SiteManagement.ViewsEN.HrefValue = ""
                SiteManagement.ViewsEN.TooltipValue = ""

                ' UserID_Add
                SiteManagement.UserID_Add.LinkCustomAttributes = ""
                SiteManagement.UserID_Add.HrefValue = ""
                SiteManagement.UserID_Add.TooltipValue = ""

                ' Date_Add
                SiteManagement.Date_Add.LinkCustomAttributes = ""
                SiteManagement.Date_Add.HrefValue = ""
                SiteManagement.Date_Add.TooltipValue = ""

                ' UserID_Edit
                SiteManagement.UserID_Edit.LinkCustomAttributes = ""
                SiteManagement.UserID_Edit.HrefValue = ""
                SiteManagement.UserID_Edit.TooltipValue = ""

                ' Date_Edit
                SiteManagement.Date_Edit.LinkCustomAttributes = ""
                SiteManagement.Date_Edit.HrefValue = ""
                SiteManagement.Date_Edit.TooltipValue = ""

            ElseIf SiteManagement.RowType = EW_ROWTYPE_EDIT Then  ' Edit row

                ' TitleAR
                SiteManagement.TitleAR.EditCustomAttributes = ""
                ' Text values are HTML-encoded for the input controls, so characters such as < or
                ' quotes appear as typed instead of being read as markup.
                SiteManagement.TitleAR.EditValue = ew_HtmlEncode(SiteManagement.TitleAR.CurrentValue)

                ' TitleEN
                SiteManagement.TitleEN.EditCustomAttributes = ""
                SiteManagement.TitleEN.EditValue = ew_HtmlEncode(SiteManagement.TitleEN.CurrentValue)

                ' DescriptionAR
                SiteManagement.DescriptionAR.EditCustomAttributes = ""
                SiteManagement.DescriptionAR.EditValue = ew_HtmlEncode(SiteManagement.DescriptionAR.CurrentValue)

                ' DescriptionEN
                SiteManagement.DescriptionEN.EditCustomAttributes = ""
                SiteManagement.DescriptionEN.EditValue = ew_HtmlEncode(SiteManagement.DescriptionEN.CurrentValue)

                ' Photo
                SiteManagement.Photo.EditCustomAttributes = ""
                If Not IsDBNull(SiteManagement.Photo.Upload.DbValue) Then
                    ' The photo's edit value is the stored file name rather than any newly
                    ' uploaded one; a DBNull name gives empty text.
                    SiteManagement.Photo.EditValue = SiteManagement.Photo.Upload.DbValue
                Else
                    SiteManagement.Photo.EditValue = ""
                End If

                ' CaptionAR
                SiteManagement.CaptionAR.EditCustomAttributes = ""
                SiteManagement.CaptionAR.EditValue = ew_HtmlEncode(SiteManagement.CaptionAR.CurrentValue)

                ' CaptionEN
                SiteManagement.CaptionEN.EditCustomAttributes = ""
                SiteManagement.CaptionEN.EditValue = ew_HtmlEncode(SiteManagement.CaptionEN.CurrentValue)

                ' URLTitleAR
                SiteManagement.URLTitleAR.EditCustomAttributes = ""
                SiteManagement.URLTitleAR.EditValue = ew_HtmlEncode(SiteManagement.URLTitleAR.CurrentValue)

                ' URLTitleEN
                SiteManagement.URLTitleEN.EditCustomAttributes = ""
                SiteManagement.URLTitleEN.EditValue = ew_HtmlEncode(SiteManagement.URLTitleEN.CurrentValue)

                ' BrowserTitleAR
                SiteManagement.BrowserTitleAR.EditCustomAttributes = ""
                SiteManagement.BrowserTitleAR.EditValue = ew_HtmlEncode(SiteManagement.BrowserTitleAR.CurrentValue)

                ' BrowserTitleEN
                SiteManagement.BrowserTitleEN.EditCustomAttributes = ""
                SiteManagement.BrowserTitleEN.EditValue = ew_HtmlEncode(SiteManagement.BrowserTitleEN.CurrentValue)

                ' MetaKeywordAR
                SiteManagement.MetaKeywordAR.EditCustomAttributes = ""
                SiteManagement.MetaKeywordAR.EditValue = ew_HtmlEncode(SiteManagement.MetaKeywordAR.CurrentValue)

                ' MetaKeywordEN
                SiteManagement.MetaKeywordEN.EditCustomAttributes = ""
                SiteManagement.MetaKeywordEN.EditValue = ew_HtmlEncode(SiteManagement.MetaKeywordEN.CurrentValue)

                ' MetaDescriptionAR
                SiteManagement.MetaDescriptionAR.EditCustomAttributes = ""
                SiteManagement.MetaDescriptionAR.EditValue = ew_HtmlEncode(SiteManagement.MetaDescriptionAR.CurrentValue)

                ' MetaDescriptionEN
                SiteManagement.MetaDescriptionEN.EditCustomAttributes = ""
                SiteManagement.MetaDescriptionEN.EditValue = ew_HtmlEncode(SiteManagement.MetaDescriptionEN.CurrentValue)

                ' SortAR
                SiteManagement.SortAR.EditCustomAttributes = ""
                SiteManagement.SortAR.EditValue = ew_HtmlEncode(SiteManagement.SortAR.CurrentValue)

                ' SortEN
                SiteManagement.SortEN.EditCustomAttributes = ""
                SiteManagement.SortEN.EditValue = ew_HtmlEncode(SiteManagement.SortEN.CurrentValue)

                ' ViewsAR
                SiteManagement.ViewsAR.EditCustomAttributes = ""
                ' The view counts get their raw value without encoding.
                SiteManagement.ViewsAR.EditValue = SiteManagement.ViewsAR.CurrentValue
                SiteManagement.ViewsAR.ViewCustomAttributes = ""

                ' ViewsEN
                SiteManagement.ViewsEN.EditCustomAttributes = ""
                SiteManagement.ViewsEN.EditValue = SiteManagement.ViewsEN.CurrentValue
                SiteManagement.ViewsEN.ViewCustomAttributes = ""

                ' Edit refer script
                ' TitleAR
                SiteManagement.TitleAR.HrefValue = ""

                ' TitleEN
                SiteManagement.TitleEN.HrefValue = ""

                ' DescriptionAR
                SiteManagement.DescriptionAR.HrefValue = ""

                ' DescriptionEN
                SiteManagement.DescriptionEN.HrefValue = ""

                ' Photo
                If Not IsDBNull(SiteManagement.Photo.Upload.DbValue) Then
                    ' Same link rule as the view branch, but it falls back from EditValue instead
                    ' of ViewValue.
                    SiteManagement.Photo.HrefValue = ew_UploadPathEx(False, SiteManagement.Photo.UploadPath) & IIf(ew_NotEmpty(SiteManagement.Photo.EditValue), Convert.ToString(SiteManagement.Photo.EditValue), Convert.ToString(SiteManagement.Photo.CurrentValue)) ' Add prefix/suffix
                    SiteManagement.Photo.LinkAttrs("target") = "_blank"
                    If SiteManagement.Export <> "" Then SiteManagement.Photo.HrefValue = ew_ConvertFullUrl(Convert.ToString(SiteManagement.Photo.HrefValue))
                Else
                    SiteManagement.Photo.HrefValue = ""
                End If

                ' CaptionAR
                SiteManagement.CaptionAR.HrefValue = ""

                ' CaptionEN
                SiteManagement.CaptionEN.HrefValue = ""

                ' URLTitleAR
                SiteManagement.URLTitleAR.HrefValue = ""

                ' URLTitleEN
                SiteManagement.URLTitleEN.HrefValue = ""

                ' BrowserTitleAR
                SiteManagement.BrowserTitleAR.HrefValue = ""

                ' BrowserTitleEN
                SiteManagement.BrowserTitleEN.HrefValue = ""

                ' MetaKeywordAR
                SiteManagement.MetaKeywordAR.HrefValue = ""

                ' MetaKeywordEN
                SiteManagement.MetaKeywordEN.HrefValue = ""

                ' MetaDescriptionAR
                SiteManagement.MetaDescriptionAR.HrefValue = ""

                ' MetaDescriptionEN
                SiteManagement.MetaDescriptionEN.HrefValue = ""

                ' SortAR
                SiteManagement.SortAR.HrefValue = ""

                ' SortEN
                SiteManagement.SortEN.HrefValue = ""

                ' ViewsAR
                SiteManagement.ViewsAR.HrefValue = ""

                ' ViewsEN
                SiteManagement.ViewsEN.HrefValue = ""

                ' UserID_Add
                SiteManagement.UserID_Add.HrefValue = ""

                ' Date_Add
                SiteManagement.Date_Add.HrefValue = ""

                ' UserID_Edit
                SiteManagement.UserID_Edit.HrefValue = ""

                ' Date_Edit
                SiteManagement.Date_Edit.HrefValue = ""
            End If
            ' Field titles are set up only for add, edit and search rows, which on this page means
            ' the edit row just rendered.
            If SiteManagement.RowType = EW_ROWTYPE_ADD _
                Or SiteManagement.RowType = EW_ROWTYPE_EDIT _
                Or SiteManagement.RowType = EW_ROWTYPE_SEARCH Then ' Add/Edit/Search row
                SiteManagement.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If SiteManagement.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                SiteManagement.Row_Rendered()
            End If
        End Sub

        ' Validate form
        Public Function ValidateForm() As Boolean

            ' Initialize form error message
            gsFormError = ""

            ' Check if validation required
            If Not ew_CheckFileType(SiteManagement.Photo.Upload.FileName) Then
                ' Every check appends to gsFormError instead of returning early, so one post
                ' reports all its problems together; this one rejects an uploaded file whose name
                ' fails ew_CheckFileType.
                ew_AddMessage(gsFormError, Language.Phrase("WrongFileType"))
            End If
            ' An upload larger than 2000000 adds the MaxFileSize phrase with %s replaced by that
            ' number: a FileSize of 2500000 fails, while a FileSize of 0 skips the check.
            If SiteManagement.Photo.Upload.FileSize > 0 AndAlso SiteManagement.Photo.Upload.FileSize > 2000000 Then
                If SiteManagement.Photo.Upload.FileSize > 2000000 Then
                    ew_AddMessage(gsFormError, Language.Phrase("MaxFileSize").Replace("%s", Convert.ToString(2000000)))
                End If
            End If
            ' Upload action 3 with no file value is reported as a missing required photo.
            If SiteManagement.Photo.Upload.Action = "3" AndAlso IsDBNull(SiteManagement.Photo.Upload.Value) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & SiteManagement.Photo.FldCaption)
            End If
            ' The required text fields are checked on their posted FormValue, not on what the
            ' database holds.
            If ew_Empty(SiteManagement.CaptionAR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & SiteManagement.CaptionAR.FldCaption)
            End If
            If ew_Empty(SiteManagement.CaptionEN.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & SiteManagement.CaptionEN.FldCaption)
            End If
            If ew_Empty(SiteManagement.URLTitleAR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & SiteManagement.URLTitleAR.FldCaption)
            End If
            If ew_Empty(SiteManagement.BrowserTitleAR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & SiteManagement.BrowserTitleAR.FldCaption)
            End If
            If ew_Empty(SiteManagement.MetaKeywordAR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & SiteManagement.MetaKeywordAR.FldCaption)
            End If
            If ew_Empty(SiteManagement.MetaDescriptionAR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & SiteManagement.MetaDescriptionAR.FldCaption)
            End If
            If ew_Empty(SiteManagement.SortAR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & SiteManagement.SortAR.FldCaption)
            End If
            ' SortAR must also pass ew_CheckInteger, so a posted value of abc adds the field's own
            ' error message even though it is not empty.
            If Not ew_CheckInteger(CStr(SiteManagement.SortAR.FormValue)) Then
                ew_AddMessage(gsFormError, SiteManagement.SortAR.FldErrMsg)
            End If
            If ew_Empty(SiteManagement.SortEN.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & SiteManagement.SortEN.FldCaption)
            End If
            If Not ew_CheckInteger(CStr(SiteManagement.SortEN.FormValue)) Then
                ew_AddMessage(gsFormError, SiteManagement.SortEN.FldErrMsg)
            End If

            ' Return validate result
            Dim bValidateForm As Boolean = ew_Empty(gsFormError)

            ' Call Form_CustomValidate event
            Dim sFormCustomError As String = ""
            ' Form_CustomValidate runs only when the built-in checks passed, because AndAlso
            ' short-circuits; any text it returns is appended to gsFormError, which Page_Main
            ' copies into FailureMessage.
            bValidateForm = bValidateForm AndAlso Form_CustomValidate(sFormCustomError)
            ew_AddMessage(gsFormError, sFormCustomError)
            Return bValidateForm
        End Function

        ' Update record based on key values
        Public Function EditRow() As Boolean
            ' Rereads the row by key to capture old values, builds rsnew with only the columns to
            ' write, lets Row_Updating approve or veto, handles the photo file, then calls
            ' SiteManagement.Update. It returns True only when the update reports a changed row.
            Dim bUpdateRow As Boolean = False
            Dim drRow As SqlDataReader = Nothing
            Dim rsold As OrderedDictionary = Nothing
            Dim rsnew As New OrderedDictionary
            Dim sFilter As String = SiteManagement.KeyFilter
            SiteManagement.CurrentFilter = sFilter
            Dim sSql As String = SiteManagement.SQL
            Try
                ' A regular data reader is used here, not the temporary one, so it is closed
                ' explicitly on each path below; a query error or a missing row returns False.
                drRow = Conn.GetDataReader(sSql)
            Catch ex As Exception
                FailureMessage = ex.Message
                If drRow IsNot Nothing Then drRow.Close()
                Return False
            End Try
            If Not drRow.Read() Then
                drRow.Close()
                Return False
            End If
            ' Inside this block each editable field adds itself to rsnew through SetDbValue, given
            ' its current value, DBNull as the alternative and its ReadOnly flag, while rsold
            ' keeps the row as it was read.
            Try

                ' Get old values
                rsold = Conn.GetRow(drRow)

                ' Field TitleAR
                SiteManagement.TitleAR.SetDbValue(rsnew, SiteManagement.TitleAR.CurrentValue, System.DBNull.Value, SiteManagement.TitleAR.ReadOnly)

                ' Field TitleEN
                SiteManagement.TitleEN.SetDbValue(rsnew, SiteManagement.TitleEN.CurrentValue, System.DBNull.Value, SiteManagement.TitleEN.ReadOnly)

                ' Field DescriptionAR
                SiteManagement.DescriptionAR.SetDbValue(rsnew, SiteManagement.DescriptionAR.CurrentValue, System.DBNull.Value, SiteManagement.DescriptionAR.ReadOnly)

                ' Field DescriptionEN
                SiteManagement.DescriptionEN.SetDbValue(rsnew, SiteManagement.DescriptionEN.CurrentValue, System.DBNull.Value, SiteManagement.DescriptionEN.ReadOnly)

                ' Field Photo
                If SiteManagement.Photo.Upload.Action = "1" Then ' Keep
                ElseIf SiteManagement.Photo.Upload.Action = "2" Or SiteManagement.Photo.Upload.Action = "3" Then ' Update/Remove
                    ' For actions 2 and 3 the old file name comes from the row just read. A null
                    ' upload value writes DBNull, a file with the same name as the stored one
                    ' keeps that name, and any other name goes through ew_UploadFileNameEx with
                    ' the upload folder. Action 1 leaves Photo out of rsnew, so the column is not
                    ' written.
                    SiteManagement.Photo.Upload.DbValue = rsold("Photo") 'Get original value
                    If IsDBNull(SiteManagement.Photo.Upload.Value) Then
                        rsnew("Photo") = System.DBNull.Value
                    Else
                        If ew_SameText(SiteManagement.Photo.Upload.FileName, SiteManagement.Photo.Upload.DbValue) Then
                            rsnew("Photo") = SiteManagement.Photo.Upload.FileName
                        Else
                            rsnew("Photo") = ew_UploadFileNameEx(ew_UploadPathEx(True, SiteManagement.Photo.UploadPath), SiteManagement.Photo.Upload.FileName)
                        End If
                    End If
                End If

                ' Field CaptionAR
                SiteManagement.CaptionAR.SetDbValue(rsnew, SiteManagement.CaptionAR.CurrentValue, System.DBNull.Value, SiteManagement.CaptionAR.ReadOnly)

                ' Field CaptionEN
                SiteManagement.CaptionEN.SetDbValue(rsnew, SiteManagement.CaptionEN.CurrentValue, System.DBNull.Value, SiteManagement.CaptionEN.ReadOnly)

                ' Field URLTitleAR
                SiteManagement.URLTitleAR.SetDbValue(rsnew, SiteManagement.URLTitleAR.CurrentValue, System.DBNull.Value, SiteManagement.URLTitleAR.ReadOnly)

                ' Field URLTitleEN
                SiteManagement.URLTitleEN.SetDbValue(rsnew, SiteManagement.URLTitleEN.CurrentValue, System.DBNull.Value, SiteManagement.URLTitleEN.ReadOnly)

                ' Field BrowserTitleAR
                SiteManagement.BrowserTitleAR.SetDbValue(rsnew, SiteManagement.BrowserTitleAR.CurrentValue, System.DBNull.Value, SiteManagement.BrowserTitleAR.ReadOnly)

                ' Field BrowserTitleEN
                SiteManagement.BrowserTitleEN.SetDbValue(rsnew, SiteManagement.BrowserTitleEN.CurrentValue, System.DBNull.Value, SiteManagement.BrowserTitleEN.ReadOnly)

                ' Field MetaKeywordAR
                SiteManagement.MetaKeywordAR.SetDbValue(rsnew, SiteManagement.MetaKeywordAR.CurrentValue, System.DBNull.Value, SiteManagement.MetaKeywordAR.ReadOnly)

                ' Field MetaKeywordEN
                SiteManagement.MetaKeywordEN.SetDbValue(rsnew, SiteManagement.MetaKeywordEN.CurrentValue, System.DBNull.Value, SiteManagement.MetaKeywordEN.ReadOnly)

                ' Field MetaDescriptionAR
                SiteManagement.MetaDescriptionAR.SetDbValue(rsnew, SiteManagement.MetaDescriptionAR.CurrentValue, System.DBNull.Value, SiteManagement.MetaDescriptionAR.ReadOnly)

                ' Field MetaDescriptionEN
                SiteManagement.MetaDescriptionEN.SetDbValue(rsnew, SiteManagement.MetaDescriptionEN.CurrentValue, System.DBNull.Value, SiteManagement.MetaDescriptionEN.ReadOnly)

                ' Field SortAR
                SiteManagement.SortAR.SetDbValue(rsnew, SiteManagement.SortAR.CurrentValue, System.DBNull.Value, SiteManagement.SortAR.ReadOnly)

                ' Field SortEN
                SiteManagement.SortEN.SetDbValue(rsnew, SiteManagement.SortEN.CurrentValue, System.DBNull.Value, SiteManagement.SortEN.ReadOnly)

                ' Field UserID_Edit
                SiteManagement.UserID_Edit.DbValue = CurrentUserID()
                ' The editing user and time are stamped from CurrentUserID and ew_CurrentDateTime
                ' whatever was posted, so rsnew holds at least these two entries once this block
                ' completes.
                rsnew("UserID_Edit") = SiteManagement.UserID_Edit.DbValue

                ' Field Date_Edit
                SiteManagement.Date_Edit.DbValue = ew_CurrentDateTime()
                rsnew("Date_Edit") = SiteManagement.Date_Edit.DbValue
            Catch ex As Exception
                ' Any error while building rsnew closes the reader and reports the exception text.
                FailureMessage = ex.Message
                drRow.Close()
                Return False
            End Try

            ' Close reader
            drRow.Close()

            ' Call Row Updating event
            If SiteManagement.Row_Updating(rsold, rsnew) Then
                ' Files are touched only after Row_Updating approves. A new upload named like the
                ' stored file is saved under the name in rsnew with the third argument True and
                ' DbValue is cleared so the delete below skips it; a different name is saved with
                ' False.
                If Not IsDBNull(SiteManagement.Photo.Upload.Value) Then
                    If ew_SameText(SiteManagement.Photo.Upload.FileName, SiteManagement.Photo.Upload.DbValue) Then
                        SiteManagement.Photo.Upload.SaveToFile(SiteManagement.Photo.UploadPath, CStr(rsnew("Photo")), True)
                        SiteManagement.Photo.Upload.DbValue = "" 'No need to delete any more
                    Else
                        SiteManagement.Photo.Upload.SaveToFile(SiteManagement.Photo.UploadPath, CStr(rsnew("Photo")), False)
                    End If
                End If
                ' For update or remove, the old file named in DbValue is deleted: replacing
                ' old.jpg with new.jpg saves new.jpg and deletes old.jpg, while uploading old.jpg
                ' again overwrites it and deletes nothing. This file work is finished before
                ' SiteManagement.Update runs.
                If SiteManagement.Photo.Upload.Action = "2" Or SiteManagement.Photo.Upload.Action = "3" Then ' Update/Remove
                    If ew_NotEmpty(SiteManagement.Photo.Upload.DbValue) Then ew_DeleteFile(ew_UploadPathEx(True, SiteManagement.Photo.UploadPath) & SiteManagement.Photo.Upload.DbValue)
                End If
                If rsnew.Count > 0 Then
                    Try
                        ' Success means Update reported more than zero affected rows; an exception
                        ' sets FailureMessage and returns before the upload's session state is
                        ' removed.
                        bUpdateRow = SiteManagement.Update(rsnew) > 0
                    Catch ex As Exception
                        FailureMessage = ex.Message
                        Return False
                    End Try
                Else
                    bUpdateRow = True
                End If
            Else
                ' A veto uses the table's CancelMessage when one was set, clearing it so it does
                ' not show again, and otherwise the general UpdateCancelled phrase.
                If SiteManagement.CancelMessage <> "" Then
                    FailureMessage = SiteManagement.CancelMessage
                    SiteManagement.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("UpdateCancelled")
                End If
                bUpdateRow = False
            End If
            If bUpdateRow Then
                ' Row_Updated receives both the old and new value dictionaries, and only after a
                ' successful write.
                SiteManagement.Row_Updated(rsold, rsnew) ' Call Row Updated event
            End If
            ' The upload's session copy is dropped on every path that reaches here, whether the
            ' update succeeded, was vetoed or changed no rows.
            SiteManagement.Photo.Upload.RemoveFromSession()
            Return bUpdateRow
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

            'Return error message in CustomError
            Return True
        End Function
    End Class

End Class
