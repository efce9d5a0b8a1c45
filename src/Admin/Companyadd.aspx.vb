' Serves the admin page that creates a Company record, either blank or copied from an existing
' row, and can create CompanyDictionary detail rows along with it. Page_Load builds the nested
' cCompany_add object and runs Page_Init, which checks login and add permission. It then runs
' Page_Main, which picks one of three actions: show a blank form (I), copy a row (C) or insert
' (A). On a post back, posted values go through LoadFormValues and ValidateForm into AddRow; after
' any failure RestoreFormValues puts them back before RenderRow builds edit values for the
' redisplay. The table objects live on the parent page and are shared through delegating
' properties, and Page_Terminate disposes them and optionally redirects.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Collections.Specialized
Imports System.Web

''' <summary>
''' Code-behind for the add page; the real work sits in the nested cCompany_add, which Page_Load
''' creates for each request and Page_Unload disposes.
''' </summary>
Public Class Companyadd
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Created fresh in each Page_Load; Page_Unload disposes it only if it exists, so an exception
    ''' before construction does not lead to a dispose on Nothing.
    ''' </summary>
    Public Company_add As cCompany_add

    '
    ' Page_Load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Page init
        Company_add = New cCompany_add(Me)

        ' Save form values
        Dim nv As New NameValueCollection
        ' Copies the posted fields into a new collection and keeps it in session under
        ' EW_FORM_VALUES; Page_Unload clears that collection and removes the entry again at the
        ' end of the request.
        nv.Add(Request.Form)
        Session("EW_FORM_VALUES") = nv

        ' Page Load event
        CurrentPage = Company_add
        ' CurrentPage is set before Page_Init, so code running during initialization already sees
        ' this page object. Page_Init can redirect to the login or list page; a one-argument
        ' Response.Redirect ends the response, so Page_Main is then not reached.
        Company_add.Page_Init()

        ' Page main processing
        Response.Buffer = True
        ' Buffering is switched on before any output, so the later Page_Terminate calls with a URL
        ' (after a successful add, or when a copy source is missing) can still clear the response
        ' and redirect.
        ew_Header(False)
        Company_add.Page_Main()

    End Sub

    '
    ' Page_Unload
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Clear empties the collection object itself as well as dropping the session entry, so
        ' anything still holding a reference to it sees it empty.
        If Not Session("EW_FORM_VALUES") Is Nothing Then
            DirectCast(Session("EW_FORM_VALUES"), NameValueCollection).Clear()
            Session.Remove("EW_FORM_VALUES")
        End If
        ' Dispose runs Page_Terminate with an empty URL, which runs the unload hooks and disposes
        ' the connection and table objects without redirecting.
        If Not Company_add Is Nothing Then
            Company_add.Dispose()
        End If
    End Sub

    '
    ' Page class
    '
    Public Class cCompany_add
        Inherits AspNetMakerPage
        Implements System.IDisposable
        '
        ' Private declarations
        '
        Private RsWrk As ArrayList ' Recordset
        ''' <summary>
        ''' drWrk, sSqlWrk, sWhereWrk and sFilterWrk are scratch state shared by every lookup in
        ''' RenderRow; each lookup overwrites all of them in turn, so a lookup must not rely on
        ''' values left by the one before it.
        ''' </summary>
        Private drWrk As DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Private arwrk() As String
        ''' <summary>
        ''' alwrk and odwrk hold the option lists built in the add branch of RenderRow; each list is
        ''' assigned to one field's EditValue, and alwrk is then replaced by a new list, so no two
        ''' fields share one ArrayList.
        ''' </summary>
        Private alwrk As ArrayList
        Private odwrk As OrderedDictionary
        Private armultiwrk() As String

        '
        ' Page header and footer
        '
        Public PageHeader As String = ""
        ''' <summary>
        ''' ShowPageHeader and ShowPageFooter write these only when they are non-empty after the
        ''' rendering hooks have had a chance to change them.
        ''' </summary>
        Public PageFooter As String = ""

        Public DbMasterFilter As String
        Public DbDetailFilter As String
        Public Priv As Integer
        ''' <summary>
        ''' Reader positioned on the row named by the stored key, set by LoadOldRecord; Page_Main
        ''' turns its current row into the old record passed to AddRow, which takes the logo file
        ''' name from it when the upload action is 1. Set to Nothing when no key is stored.
        ''' </summary>
        Public OldRecordset As SqlDataReader = Nothing
        ''' <summary>
        ''' True when the page was opened with a CompanyID to copy, or on a post back when
        ''' LoadOldRecord found a stored key; SetUpDetailParms uses it to put the detail grid into
        ''' copy mode rather than add mode.
        ''' </summary>
        Public CopyRecord As Boolean

        '
        ' Message and confirm dialog properties
        '
        Public Property Message() As String
            Get
                ' Reading returns the text stored in session under the application's message key;
                ' it is not cleared here, ShowMessage does that after writing it out.
                Message = ew_Session("Travel_System_Centralized_Message")
            End Get
            Set(ByVal Value As String)
                ' Setting does not replace the stored text: the current session text and Value go
                ' through ew_AddMessage and the combined result is written back, so several
                ' messages set during one request all stay stored.
                Dim msg As String = System.Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, Value)
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

        Public Property FailureMessage() As String
            Get
                ' Same session pattern as Message, under the failure key; ValidateForm, AddRow and
                ' the missing-copy-source path in Page_Main feed it.
                FailureMessage = ew_Session("Travel_System_Centralized_Failure_Message")
            End Get
            Set(ByVal Value As String)
                ' As with Message, a new failure text is combined with the one already stored
                ' instead of overwriting it.
                Dim msg As String = System.Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(msg, Value)
                ew_Session("Travel_System_Centralized_Failure_Message") = msg
            End Set
        End Property

        Public Property SuccessMessage() As String
            Get
                ' Same session pattern as Message, under the success key; Page_Main sets it after
                ' a successful insert, just before redirecting.
                SuccessMessage = ew_Session("Travel_System_Centralized_Success_Message")
            End Get
            Set(ByVal Value As String)
                ' As with Message, a new success text is combined with the one already stored
                ' instead of overwriting it.
                Dim msg As String = System.Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, Value)
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        ' Show message
        Public Sub ShowMessage()
            ' Each of the three messages is read from session, offered to Message_Showing with its
            ' type tag ("", "success" or "failure"), written inside a paragraph whose CSS class
            ' marks its kind, and then cleared in session. An empty message writes nothing and
            ' leaves its session entry as it was.
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ' Clearing after output means each message is shown once; a message set before a
                ' redirect stays in session until some page calls ShowMessage.
                ew_Session("Travel_System_Centralized_Message") = ""
            End If

            Dim sSuccessMessage As String = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If

            Dim sErrorMessage As String = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        '
        ' Page Url
        '
        Public ReadOnly Property PageUrl() As String
            Get
                ' The result always ends in "?" or "&", so callers can append further parameters
                ' directly. The t token with the table variable is added only when the table is
                ' set to carry its token in URLs.
                PageUrl = ew_CurrentPage() & "?"
                If Company.UseTokenInUrl Then PageUrl = PageUrl & "t=" & Company.TableVar & "&" ' Add page token
            End Get
        End Property

        ' Show Page Header
        Public Sub ShowPageHeader()
            ' Page_DataRendering receives the header by reference and may change or fill it; only
            ' a non-empty result is written, so an empty header produces no markup at all.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        ' Show Page Footer
        Public Sub ShowPageFooter()
            ' Page_DataRendered works the same way on the footer, and is called after the page
            ' data has been rendered.
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        '
        ' Validate page request
        '
        Public Function IsPageRequest() As Boolean
            ' Without URL tokens every request counts as belonging to this page. With tokens, the
            ' form's t value is compared first and a non-empty t in the query string overrides it,
            ' so a request carrying neither gives False.
            If Company.UseTokenInUrl Then
                IsPageRequest = False
                If Not objForm Is Nothing Then
                    IsPageRequest = (Company.TableVar = objForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then
                    IsPageRequest = (Company.TableVar = ew_Get("t"))
                End If
            Else
                IsPageRequest = True
            End If
        End Function

        '
        ' ASP.NET page object
        '
        Public ReadOnly Property AspNetPage() As Companyadd
            Get
                ' Casts the stored parent page back to Companyadd; CType throws if the page object
                ' was built with a parent of some other page type.
                Return CType(m_ParentPage, Companyadd)
            End Get
        End Property

        ' Company
        Public Property Company() As cCompany
            Get
                ' Company, CompanyDictionary_grid, CompanyDictionary and Users are stored on the
                ' parent page rather than here, so every page object created for the same parent
                ' reads and replaces the same instances.
                Return ParentPage.Company
            End Get
            Set(ByVal v As cCompany)
                ParentPage.Company = v
            End Set
        End Property

        ' CompanyDictionary_grid
        Public Property CompanyDictionary_grid() As cCompanyDictionary_grid
            Get
                Return ParentPage.CompanyDictionary_grid
            End Get
            Set(ByVal v As cCompanyDictionary_grid)
                ParentPage.CompanyDictionary_grid = v
            End Set
        End Property

        ' CompanyDictionary
        Public Property CompanyDictionary() As cCompanyDictionary
            Get
                Return ParentPage.CompanyDictionary
            End Get
            Set(ByVal v As cCompanyDictionary)
                ParentPage.CompanyDictionary = v
            End Set
        End Property

        ' Users
        Public Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        '
        ' Page class constructor
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' Each of the four shared table objects is created only if the parent page does not
            ' already hold one, so a second page object for the same request reuses the existing
            ' ones instead of building new ones.
            MyBase.New()

            ' Initialize parent page
            m_ParentPage = APage

            ' Initialize page object
            m_Page = Me
            m_PageID = "add"
            m_PageObjName = "Company_add"
            m_PageObjTypeName = "cCompany_add"

            ' Set up language object
            If Language Is Nothing Then
                ' The language object is created only when none exists yet; Page_Main, RenderRow
                ' and ValidateForm read phrases from it.
                Language = New cLanguage(Me)
            End If

            ' Set up table object
            If Company Is Nothing Then
                Company = New cCompany(Me)
            End If

            ' Set up detail page object
            If CompanyDictionary_grid Is Nothing Then
                ' The detail grid object is handed the parent page, while the other table objects
                ' are handed this page object.
                CompanyDictionary_grid = New cCompanyDictionary_grid(Me.ParentPage)
            End If

            ' Set up detail page object
            If CompanyDictionary Is Nothing Then
                CompanyDictionary = New cCompanyDictionary(Me)
            End If

            ' Set up table object
            If Users Is Nothing Then
                Users = New cUsers(Me)
            End If

            ' Table name (for backward compatibility)
            m_TableName = "Company"

            ' Initialize table object
            m_Table = Company

            ' Save reference to current table
            CurrentTable = Company

            ' Open connection
            If Conn Is Nothing Then
                ' The connection is created once per page object if none exists; Page_Terminate
                ' disposes it, so no database work may follow termination.
                Conn = New cConnection
            End If
        End Sub

        ''' <summary>
        ''' Order matters: login is checked with an automatic login attempt first, then table
        ''' permissions are loaded, then add permission is checked, and only then is the user ID
        ''' loaded. objForm is created last, just before the Page_Load hook, because Page_Main and
        ''' GetUploadFiles read from it.
        ''' </summary>
        Public Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' AutoLogin is tried only when the user is not logged in; if that fails too, the
            ' current address is saved and Page_Terminate redirects to the login page, which ends
            ' the request.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If

            ' Table permission
            Security.TablePermission_Loading()
            ' The user level is loaded for this page's table name, set to Company in the
            ' constructor, between the two permission hooks.
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            ' A second login check follows the permission load, so the add-permission check below
            ' only runs for a logged-in user.
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' A logged-in user without add permission goes back to the list page instead of the
            ' login page, again after the current address is saved.
            If Not Security.CanAdd Then
                Security.SaveLastUrl()
                Page_Terminate("Companylist.aspx") ' No add permission, return to list
            End If

            ' User ID
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user; AddRow later stores CurrentUserID()
            ' as UserID_Add.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create form object
            objForm = New cFormObj

            ' Load page data
            ParentPage.Page_Loading()
            Page_Load()
        End Sub

        '
        ' Page terminate
        '
        Public Sub Dispose() Implements System.IDisposable.Dispose
            ' Routes through Page_Terminate with an empty URL, so disposal cleans up without a
            ' redirect.
            Page_Terminate("")
        End Sub

        ' Page Terminate
        Public Sub Page_Terminate(ByVal url As String)
            ' The unload hooks run first, then Page_Redirecting, which receives the URL by
            ' reference and may change or clear it before the redirect decision below. After that
            ' the connection and all four shared table objects are disposed, so nothing may use
            ' them once this returns.
            Page_Unload()
            ParentPage.Page_Unloaded()
            Page_Redirecting(url)

            ' Close connection
            Conn.Dispose()

            ' Clean up table object
            Company.Dispose()

            ' Clean up detail page object
            CompanyDictionary_grid.Dispose()

            ' Clean up detail page object
            CompanyDictionary.Dispose()

            ' Clean up table object
            Users.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(url) Then
                ' Buffered output is discarded before redirecting, and Redirect with only a URL
                ' ends the response, so code after a Page_Terminate call with a URL does not run.
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(url)
            End If
        End Sub

        '
        ' Page main
        '
        Public Sub Page_Main()
            ' Only set in the A branch, where it holds the target of the redirect after a
            ' successful insert.
            Dim sReturnUrl As String

            ' Process form if post back
            If ew_NotEmpty(objForm.GetValue("a_add")) Then
                Company.CurrentAction = objForm.GetValue("a_add") ' Get form action
                CopyRecord = LoadOldRecord() ' Load old record
                LoadFormValues() ' Get form values
                SetUpDetailParms() ' Set up detail parameters

                ' Validate form if post back
                If Not ValidateForm() Then
                    Company.CurrentAction = "I" ' Form error, reset action
                    Company.EventCancelled = True ' Event cancelled
                    RestoreFormValues()
                    FailureMessage = gsFormError
                End If
            Else

                ' Load key values from QueryString
                CopyRecord = True
                ' A CompanyID in the query string means copy that row. The key is stored with
                ' SetKey so that LoadRow below and LoadOldRecord on the later post back can find
                ' it. Without one the key is cleared, so a post back from a blank form finds no
                ' old record.
                If ew_Get("CompanyID") <> "" Then
                    Company.CompanyID.QueryStringValue = ew_Get("CompanyID")
                    Company.SetKey("CompanyID", Company.CompanyID.CurrentValue) ' Set up key
                Else
                    Company.SetKey("CompanyID", "") ' Clear key
                    CopyRecord = False
                End If
                ' Defaults are loaded only for a blank form; a copy takes its values from LoadRow
                ' in the C case below.
                If CopyRecord Then
                    Company.CurrentAction = "C" ' Copy record
                Else
                    Company.CurrentAction = "I" ' Display blank record
                    LoadDefaultValues() ' Load default values
                End If
            End If

            ' Set up detail parameters
            SetUpDetailParms()

            ' Perform action based on action code
            Select Case Company.CurrentAction
                ' Nothing to do here: the default or restored values are already in place for
                ' RenderRow.
                Case "I" ' Blank record, no action required

                Case "C" ' Copy an existing record
                    ' A copy source that can no longer be read sets the NoRecord failure message
                    ' in session and redirects to the list page.
                    If Not LoadRow() Then ' Load record based on key
                        FailureMessage = Language.Phrase("NoRecord") ' No record found
                        Page_Terminate("Companylist.aspx") ' No matching record, return to list
                    End If

                Case "A" ' Add new record
                    Company.SendEmail = True ' Send email on add success
                    ' Conn.GetRow turns the current row of OldRecordset into the old record that
                    ' AddRow receives; AddRow takes the logo name from it when upload action 1
                    ' applies.
                    If AddRow(Conn.GetRow(OldRecordset)) Then ' Add successful
                        SuccessMessage = Language.Phrase("AddSuccess") ' Set up success message
                        ' After a successful insert with a detail table, the user is sent to the
                        ' combined master/detail URL, otherwise to the table's return URL; a
                        ' return URL on Companyview.aspx is replaced by Company.ViewUrl.
                        If ew_NotEmpty(Company.CurrentDetailTable) Then ' Handle detail grids
                            sReturnUrl = Company.DetailUrl ' Composite Detail Url
                        Else
                            sReturnUrl = Company.ReturnUrl
                        End If
                        If ew_GetPageName(sReturnUrl) = "Companyview.aspx" Then sReturnUrl = Company.ViewUrl ' If View page, no primary key
                        Page_Terminate(sReturnUrl) ' Clean up and return
                    Else
                        ' A failed insert keeps the page open: the action stays A, the posted
                        ' values are restored, and the failure message set inside AddRow stays in
                        ' session.
                        Company.EventCancelled = True ' Event cancelled
                        RestoreFormValues() ' Add failed, restore form values
                    End If
            End Select

            ' A page still running at this point is always rendered as an add row, so RenderRow
            ' builds edit values and option lists rather than view values.
            Company.RowType = EW_ROWTYPE_ADD ' Render add type

            ' Render row
            Company.ResetAttrs()
            RenderRow()
        End Sub

        '
        ' Get upload files
        '
        Public Sub GetUploadFiles()
            ' a_confirm is read with the form index set to 0 whatever row is current, then the
            ' caller's index is put back, so the upload below is bound to the current row index.
            Dim index As Integer = objForm.Index
            objForm.Index = 0
            Dim ConfirmPage As Boolean = ew_NotEmpty(objForm.GetValue("a_confirm"))
            objForm.Index = index

            ' Get upload data
            Company.CompanyLogo.Upload.Index = objForm.Index
            ' The saved database value is restored from session first. On a confirm page the whole
            ' upload state comes from session, otherwise the posted file is read from the form.
            Company.CompanyLogo.Upload.RestoreDbFromSession()
            If ConfirmPage Then ' Overwrite with session value if confirm page
                Company.CompanyLogo.Upload.RestoreFromSession()
            Else
                Company.CompanyLogo.Upload.SetForm(objForm)
                ' If the upload fails, its message is written, the page is cleaned up without a
                ' redirect and the response ends here, so no validation or insert follows.
                If Not Company.CompanyLogo.Upload.UploadFile() Then
                    ew_Write(Company.CompanyLogo.Upload.Message)
                    Page_Terminate("")
                    ew_End()
                End If
                ' The upload state is saved to session, and its file name becomes the field's
                ' current value, which ValidateForm and AddRow read through Upload.
                Company.CompanyLogo.Upload.SaveToSession() ' Save to session
                Company.CompanyLogo.CurrentValue = Company.CompanyLogo.Upload.FileName
            End If
        End Sub

        '
        ' Load default values
        '
        Public Sub LoadDefaultValues()
            ' Every field starts as DBNull with OldValue equal to CurrentValue, so nothing counts
            ' as changed. The exception is Show_The_Travel_System_Website, which defaults to 1 and
            ' keeps whatever OldValue it had. CompanyLogo's default goes into the upload's
            ' database value, and its OldValue follows that.
            Company.Name_Unused.CurrentValue = DBNull.Value
            Company.Name_Unused.OldValue = Company.Name_Unused.CurrentValue
            Company.CompanyCode.CurrentValue = DBNull.Value
            Company.CompanyCode.OldValue = Company.CompanyCode.CurrentValue
            Company.AgentID.CurrentValue = DBNull.Value
            Company.AgentID.OldValue = Company.AgentID.CurrentValue
            Company.CountryID.CurrentValue = DBNull.Value
            Company.CountryID.OldValue = Company.CountryID.CurrentValue
            Company.CityID.CurrentValue = DBNull.Value
            Company.CityID.OldValue = Company.CityID.CurrentValue
            Company.CompanyLogo.Upload.DbValue = DBNull.Value
            Company.CompanyLogo.OldValue = Company.CompanyLogo.Upload.DbValue
            Company.CompanyLogo.CurrentValue = DBNull.Value
            Company.WebSite.CurrentValue = DBNull.Value
            Company.WebSite.OldValue = Company.WebSite.CurrentValue
            Company.zEmail.CurrentValue = DBNull.Value
            Company.zEmail.OldValue = Company.zEmail.CurrentValue
            Company.SenderEmail.CurrentValue = DBNull.Value
            Company.SenderEmail.OldValue = Company.SenderEmail.CurrentValue
            Company.SenderName.CurrentValue = DBNull.Value
            Company.SenderName.OldValue = Company.SenderName.CurrentValue
            Company.BCC.CurrentValue = DBNull.Value
            Company.BCC.OldValue = Company.BCC.CurrentValue
            Company.HotLine.CurrentValue = DBNull.Value
            Company.HotLine.OldValue = Company.HotLine.CurrentValue
            Company.Phone.CurrentValue = DBNull.Value
            Company.Phone.OldValue = Company.Phone.CurrentValue
            Company.Fax.CurrentValue = DBNull.Value
            Company.Fax.OldValue = Company.Fax.CurrentValue
            Company.GoogleMap.CurrentValue = DBNull.Value
            Company.GoogleMap.OldValue = Company.GoogleMap.CurrentValue
            Company.CreateDate.CurrentValue = DBNull.Value
            Company.CreateDate.OldValue = Company.CreateDate.CurrentValue
            Company.Address.CurrentValue = DBNull.Value
            Company.Address.OldValue = Company.Address.CurrentValue
            Company.BestOffers_OfferActivation.CurrentValue = DBNull.Value
            Company.BestOffers_OfferActivation.OldValue = Company.BestOffers_OfferActivation.CurrentValue
            Company.UmrahPrice_OfferActivation.CurrentValue = DBNull.Value
            Company.UmrahPrice_OfferActivation.OldValue = Company.UmrahPrice_OfferActivation.CurrentValue
            Company.GoogleAnalytics.CurrentValue = DBNull.Value
            Company.GoogleAnalytics.OldValue = Company.GoogleAnalytics.CurrentValue
            Company.BrawserTitle.CurrentValue = DBNull.Value
            Company.BrawserTitle.OldValue = Company.BrawserTitle.CurrentValue
            Company.MetaKeyword.CurrentValue = DBNull.Value
            Company.MetaKeyword.OldValue = Company.MetaKeyword.CurrentValue
            Company.MetaDescription.CurrentValue = DBNull.Value
            Company.MetaDescription.OldValue = Company.MetaDescription.CurrentValue
            ' The only non-null default; as the string "1" it matches the value of the Yes entry
            ' that RenderRow builds for this field.
            Company.Show_The_Travel_System_Website.CurrentValue = 1
            Company.Special_The_Travel_System_Website.CurrentValue = DBNull.Value
            Company.Special_The_Travel_System_Website.OldValue = Company.Special_The_Travel_System_Website.CurrentValue
            Company.CurrencyID.CurrentValue = DBNull.Value
            Company.CurrencyID.OldValue = Company.CurrencyID.CurrentValue
            Company.UserID_Add.CurrentValue = DBNull.Value
            Company.UserID_Add.OldValue = Company.UserID_Add.CurrentValue
            Company.Date_Add.CurrentValue = DBNull.Value
            Company.Date_Add.OldValue = Company.Date_Add.CurrentValue
        End Sub

        '
        ' Load form values
        '
        Public Sub LoadFormValues()

            ' Get upload data
            GetUploadFiles()

            ' Load from form
            If Not Company.Name_Unused.FldIsDetailKey Then
                ' Fields flagged FldIsDetailKey are not overwritten, because their value comes
                ' from a master key rather than from the form. CompanyID and CompanyLogo are not
                ' read from form fields here; the logo arrives through GetUploadFiles above.
                Company.Name_Unused.FormValue = objForm.GetValue("x_Name_Unused")
            End If
            If Not Company.CompanyCode.FldIsDetailKey Then
                Company.CompanyCode.FormValue = objForm.GetValue("x_CompanyCode")
            End If
            If Not Company.AgentID.FldIsDetailKey Then
                Company.AgentID.FormValue = objForm.GetValue("x_AgentID")
            End If
            If Not Company.CountryID.FldIsDetailKey Then
                Company.CountryID.FormValue = objForm.GetValue("x_CountryID")
            End If
            If Not Company.CityID.FldIsDetailKey Then
                Company.CityID.FormValue = objForm.GetValue("x_CityID")
            End If
            If Not Company.WebSite.FldIsDetailKey Then
                Company.WebSite.FormValue = objForm.GetValue("x_WebSite")
            End If
            If Not Company.zEmail.FldIsDetailKey Then
                Company.zEmail.FormValue = objForm.GetValue("x_zEmail")
            End If
            If Not Company.SenderEmail.FldIsDetailKey Then
                Company.SenderEmail.FormValue = objForm.GetValue("x_SenderEmail")
            End If
            If Not Company.SenderName.FldIsDetailKey Then
                Company.SenderName.FormValue = objForm.GetValue("x_SenderName")
            End If
            If Not Company.BCC.FldIsDetailKey Then
                Company.BCC.FormValue = objForm.GetValue("x_BCC")
            End If
            If Not Company.HotLine.FldIsDetailKey Then
                Company.HotLine.FormValue = objForm.GetValue("x_HotLine")
            End If
            If Not Company.Phone.FldIsDetailKey Then
                Company.Phone.FormValue = objForm.GetValue("x_Phone")
            End If
            If Not Company.Fax.FldIsDetailKey Then
                Company.Fax.FormValue = objForm.GetValue("x_Fax")
            End If
            If Not Company.GoogleMap.FldIsDetailKey Then
                Company.GoogleMap.FormValue = objForm.GetValue("x_GoogleMap")
            End If
            If Not Company.CreateDate.FldIsDetailKey Then
                Company.CreateDate.FormValue = objForm.GetValue("x_CreateDate")
                ' The value is unformatted from date format 7 only when x_CreateDate was posted;
                ' AddRow later replaces CreateDate with the current time in any case.
                If objForm.HasValue("x_CreateDate") Then
                    Company.CreateDate.CurrentValue = ew_UnformatDateTime(Company.CreateDate.CurrentValue, 7)
                End If
            End If
            If Not Company.Address.FldIsDetailKey Then
                Company.Address.FormValue = objForm.GetValue("x_Address")
            End If
            If Not Company.BestOffers_OfferActivation.FldIsDetailKey Then
                Company.BestOffers_OfferActivation.FormValue = objForm.GetValue("x_BestOffers_OfferActivation")
            End If
            If Not Company.UmrahPrice_OfferActivation.FldIsDetailKey Then
                Company.UmrahPrice_OfferActivation.FormValue = objForm.GetValue("x_UmrahPrice_OfferActivation")
            End If
            If Not Company.GoogleAnalytics.FldIsDetailKey Then
                Company.GoogleAnalytics.FormValue = objForm.GetValue("x_GoogleAnalytics")
            End If
            If Not Company.BrawserTitle.FldIsDetailKey Then
                Company.BrawserTitle.FormValue = objForm.GetValue("x_BrawserTitle")
            End If
            If Not Company.MetaKeyword.FldIsDetailKey Then
                Company.MetaKeyword.FormValue = objForm.GetValue("x_MetaKeyword")
            End If
            If Not Company.MetaDescription.FldIsDetailKey Then
                Company.MetaDescription.FormValue = objForm.GetValue("x_MetaDescription")
            End If
            If Not Company.Show_The_Travel_System_Website.FldIsDetailKey Then
                Company.Show_The_Travel_System_Website.FormValue = objForm.GetValue("x_Show_The_Travel_System_Website")
            End If
            If Not Company.Special_The_Travel_System_Website.FldIsDetailKey Then
                Company.Special_The_Travel_System_Website.FormValue = objForm.GetValue("x_Special_The_Travel_System_Website")
            End If
            If Not Company.CurrencyID.FldIsDetailKey Then
                Company.CurrencyID.FormValue = objForm.GetValue("x_CurrencyID")
            End If
            If Not Company.UserID_Add.FldIsDetailKey Then
                Company.UserID_Add.FormValue = objForm.GetValue("x_UserID_Add")
            End If
            If Not Company.Date_Add.FldIsDetailKey Then
                Company.Date_Add.FormValue = objForm.GetValue("x_Date_Add")
                If objForm.HasValue("x_Date_Add") Then
                    ' Date_Add is unformatted with date format 11 rather than 7, and like
                    ' CreateDate is replaced with the current time in AddRow.
                    Company.Date_Add.CurrentValue = ew_UnformatDateTime(Company.Date_Add.CurrentValue, 11)
                End If
            End If
        End Sub

        '
        ' Restore form values
        '
        Public Sub RestoreFormValues()
            ' LoadOldRecord reloads the stored record first, and the posted values are then
            ' written over CurrentValue field by field, so the redrawn form shows what the user
            ' entered. Here the two dates are unformatted without checking whether they were
            ' posted.
            LoadOldRecord()
            Company.Name_Unused.CurrentValue = Company.Name_Unused.FormValue
            Company.CompanyCode.CurrentValue = Company.CompanyCode.FormValue
            Company.AgentID.CurrentValue = Company.AgentID.FormValue
            Company.CountryID.CurrentValue = Company.CountryID.FormValue
            Company.CityID.CurrentValue = Company.CityID.FormValue
            Company.WebSite.CurrentValue = Company.WebSite.FormValue
            Company.zEmail.CurrentValue = Company.zEmail.FormValue
            Company.SenderEmail.CurrentValue = Company.SenderEmail.FormValue
            Company.SenderName.CurrentValue = Company.SenderName.FormValue
            Company.BCC.CurrentValue = Company.BCC.FormValue
            Company.HotLine.CurrentValue = Company.HotLine.FormValue
            Company.Phone.CurrentValue = Company.Phone.FormValue
            Company.Fax.CurrentValue = Company.Fax.FormValue
            Company.GoogleMap.CurrentValue = Company.GoogleMap.FormValue
            Company.CreateDate.CurrentValue = Company.CreateDate.FormValue
            Company.CreateDate.CurrentValue = ew_UnformatDateTime(Company.CreateDate.CurrentValue, 7)
            Company.Address.CurrentValue = Company.Address.FormValue
            Company.BestOffers_OfferActivation.CurrentValue = Company.BestOffers_OfferActivation.FormValue
            Company.UmrahPrice_OfferActivation.CurrentValue = Company.UmrahPrice_OfferActivation.FormValue
            Company.GoogleAnalytics.CurrentValue = Company.GoogleAnalytics.FormValue
            Company.BrawserTitle.CurrentValue = Company.BrawserTitle.FormValue
            Company.MetaKeyword.CurrentValue = Company.MetaKeyword.FormValue
            Company.MetaDescription.CurrentValue = Company.MetaDescription.FormValue
            Company.Show_The_Travel_System_Website.CurrentValue = Company.Show_The_Travel_System_Website.FormValue
            Company.Special_The_Travel_System_Website.CurrentValue = Company.Special_The_Travel_System_Website.FormValue
            Company.CurrencyID.CurrentValue = Company.CurrencyID.FormValue
            Company.UserID_Add.CurrentValue = Company.UserID_Add.FormValue
            Company.Date_Add.CurrentValue = Company.Date_Add.FormValue
            Company.Date_Add.CurrentValue = ew_UnformatDateTime(Company.Date_Add.CurrentValue, 11)
            Company.CompanyID.CurrentValue = Company.CompanyID.FormValue
        End Sub

        '
        ' Load row based on key values
        '
        Public Function LoadRow() As Boolean
            ' The key filter built from the stored key passes through Row_Selecting, becomes the
            ' table's current filter, and only the first matching row is read. Returns False when
            ' no row matches or anything throws; the Finally block closes the temporary reader on
            ' every path, including the early return.
            Dim RsRow As SqlDataReader = Nothing
            ' Call Row Selecting event
            Dim sFilter As String = Company.KeyFilter
            Company.Row_Selecting(sFilter)

            ' Set up filter (SQL WHERE clause) and get return SQL
            Company.CurrentFilter = sFilter
            Dim sSql As String = Company.SQL

            ' Get row by data reader
            Try
                RsRow = Conn.GetTempDataReader(sSql)
                If Not RsRow.Read Then
                    LoadRow = False
                    Return LoadRow
                End If

                ' Get the field contents
                Call LoadRowValues(RsRow)
                LoadRow = True
            Catch
                LoadRow = False
            Finally
                Conn.CloseTempDataReader()
            End Try
            Return LoadRow
        End Function

        '
        ' Load row values from result set
        '
        Public Sub LoadRowValues(ByRef dr As SqlDataReader)
            ' A Nothing reader leaves every field unchanged.
            If dr Is Nothing Then Exit Sub

            ' Call Row Selected event
            Dim row As OrderedDictionary = Conn.GetRow(dr)
            ' The whole row is copied into an ordered dictionary before any field is set; since
            ' Row_Selected gets a reference to that dictionary, any change it makes to the entries
            ' is what the fields receive below.
            Company.Row_Selected(row)
            Company.CompanyID.DbValue = row("CompanyID")
            Company.Name_Unused.DbValue = row("Name_Unused")
            Company.CompanyCode.DbValue = row("CompanyCode")
            Company.AgentID.DbValue = row("AgentID")
            Company.CountryID.DbValue = row("CountryID")
            Company.CityID.DbValue = row("CityID")
            Company.CompanyLogo.Upload.DbValue = row("CompanyLogo")
            Company.WebSite.DbValue = row("WebSite")
            ' The database column Email feeds the field named zEmail.
            Company.zEmail.DbValue = row("Email")
            Company.SenderEmail.DbValue = row("SenderEmail")
            Company.SenderName.DbValue = row("SenderName")
            Company.BCC.DbValue = row("BCC")
            Company.HotLine.DbValue = row("HotLine")
            Company.Phone.DbValue = row("Phone")
            Company.Fax.DbValue = row("Fax")
            Company.GoogleMap.DbValue = row("GoogleMap")
            Company.CreateDate.DbValue = row("CreateDate")
            Company.Address.DbValue = row("Address")
            ' Bit columns are turned into the strings "1" or "0", so the comparisons with "1" in
            ' RenderRow and the ew_ConvertToBool call in AddRow both see one form; for example, a
            ' stored true becomes "1".
            Company.BestOffers_OfferActivation.DbValue = IIf(ew_ConvertToBool(row("BestOffers_OfferActivation")), "1", "0")
            Company.UmrahPrice_OfferActivation.DbValue = IIf(ew_ConvertToBool(row("UmrahPrice_OfferActivation")), "1", "0")
            Company.GoogleAnalytics.DbValue = row("GoogleAnalytics")
            ' BookingConditions, FlightDepartueMinDay, Photo, Code, Views and the edit audit
            ' fields are loaded here but have no input on this form, and AddRow does not write
            ' them.
            Company.BookingConditions.DbValue = row("BookingConditions")
            Company.FlightDepartueMinDay.DbValue = row("FlightDepartueMinDay")
            Company.BrawserTitle.DbValue = row("BrawserTitle")
            Company.MetaKeyword.DbValue = row("MetaKeyword")
            Company.MetaDescription.DbValue = row("MetaDescription")
            Company.Photo.Upload.DbValue = row("Photo")
            Company.Code.DbValue = row("Code")
            Company.Show_The_Travel_System_Website.DbValue = IIf(ew_ConvertToBool(row("Show_The_Travel_System_Website")), "1", "0")
            Company.Special_The_Travel_System_Website.DbValue = IIf(ew_ConvertToBool(row("Special_The_Travel_System_Website")), "1", "0")
            Company.CurrencyID.DbValue = row("CurrencyID")
            Company.Views.DbValue = row("Views")
            Company.UserID_Add.DbValue = row("UserID_Add")
            Company.Date_Add.DbValue = row("Date_Add")
            Company.UserID_Edit.DbValue = row("UserID_Edit")
            Company.Date_Edit.DbValue = row("Date_Edit")
        End Sub

        '
        ' Load old record
        '
        Public Function LoadOldRecord() As Boolean
            ' Returns True whenever a non-empty CompanyID key is stored, whether or not the row is
            ' found, and False only when no key is stored; in that case OldRecordset is set to
            ' Nothing. When the row is found, its values go into the fields through LoadRowValues
            ' and OldRecordset stays on that row.
            Dim bValidKey As Boolean = True

            ' Load key values from Session
            If ew_NotEmpty(Company.GetKey("CompanyID")) Then
                Company.CompanyID.CurrentValue = Company.GetKey("CompanyID") ' CompanyID
            Else
                bValidKey = False
            End If
            If bValidKey Then

                ' Load old recordset
                Company.CurrentFilter = Company.KeyFilter
                Dim sSql As String = Company.SQL
                OldRecordset = Conn.GetTempDataReader(sSql)
                If OldRecordset IsNot Nothing AndAlso OldRecordset.Read Then
                    LoadRowValues(OldRecordset) ' Load row values
                    Return True
                End If
            Else
                OldRecordset = Nothing
            End If
            Return bValidKey
        End Function

        '
        ' Numeric key value for a lookup filter
        '
        Private Function SafeSqlNumber(ByVal value As Object) As String
            ' Lookup filters are built by string concatenation, so the value is reduced to a whole
            ' number parsed and printed with the invariant culture, or to the literal NULL.
            ' Integer style allows surrounding spaces and a sign: " 42" gives "42" and "-7" gives
            ' "-7", while "3.5", "7a" or a number beyond Long's range give "NULL".
            Dim n As Long
            If Long.TryParse(System.Convert.ToString(value), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, n) Then
                Return n.ToString(System.Globalization.CultureInfo.InvariantCulture)
            End If
            ' With NULL a filter reads, for example, [AgentID] = NULL, which under SQL Server's
            ' default null handling matches no row, so a view lookup falls back to the raw value
            ' and an add-row list holds only its placeholder.
            Return "NULL"
        End Function

        '
        ' Render row values based on field settings
        '
        Public Sub RenderRow()
            ' Call Row Rendering event
            Company.Row_Rendering()

            ' Common render codes for all row types
            ' Name_Unused
            ' CompanyCode
            ' AgentID
            ' CountryID
            ' CityID
            ' CompanyLogo
            ' WebSite
            ' Email
            ' SenderEmail
            ' SenderName
            ' BCC
            ' HotLine
            ' Phone
            ' Fax
            ' GoogleMap
            ' CreateDate
            ' Address
            ' BestOffers_OfferActivation
            ' UmrahPrice_OfferActivation
            ' GoogleAnalytics
            ' BookingConditions
            ' FlightDepartueMinDay
            ' BrawserTitle
            ' MetaKeyword
            ' MetaDescription
            ' Photo
            ' Code
            ' Show_The_Travel_System_Website
            ' Special_The_Travel_System_Website
            ' CurrencyID
            ' Views
            ' UserID_Add
            ' Date_Add
            ' UserID_Edit
            ' Date_Edit

            If Company.RowType = EW_ROWTYPE_VIEW Then ' View row

                ' Name_Unused
                Company.Name_Unused.ViewValue = Company.Name_Unused.CurrentValue
                ' In the view branch each plain field copies CurrentValue to ViewValue and clears
                ' its custom attributes, and lookup fields replace IDs with names. Within this
                ' file RenderRow is called only from Page_Main, which sets the add row type first,
                ' so this branch is not taken here.
                Company.Name_Unused.ViewCustomAttributes = ""

                ' CompanyCode
                Company.CompanyCode.ViewValue = Company.CompanyCode.CurrentValue
                Company.CompanyCode.ViewCustomAttributes = ""

                ' AgentID
                If ew_NotEmpty(Company.AgentID.CurrentValue) Then
                    ' The agent name is looked up by ID and the first row read is shown; if no
                    ' agent matches, the raw ID is shown, and an empty ID shows as DBNull. For
                    ' example, AgentID 5 runs SELECT [AgentName_Unused] FROM [dbo].[Agents] WHERE
                    ' ([AgentID] = 5).
                    sFilterWrk = "[AgentID] = " & SafeSqlNumber(Company.AgentID.CurrentValue) & ""
                    sSqlWrk = "SELECT [AgentName_Unused] FROM [dbo].[Agents]"
                    sWhereWrk = ""
                    ' sWhereWrk was just emptied, so the AND branch never fires here; the filter
                    ' is only wrapped in parentheses and appended after WHERE.
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    ' The temporary reader is read once and closed right away, whether or not a
                    ' row was found.
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Company.AgentID.ViewValue = drWrk("AgentName_Unused")
                    Else
                        Company.AgentID.ViewValue = Company.AgentID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Company.AgentID.ViewValue = DBNull.Value
                End If
                Company.AgentID.ViewCustomAttributes = ""

                ' CountryID
                If ew_NotEmpty(Company.CountryID.CurrentValue) Then
                    ' Countries are joined to Agents, so a country is found only if some agent
                    ' references it, and its name repeats once per such agent; ORDER BY puts
                    ' IsActiveWebsite countries first, and only the first row is used.
                    sFilterWrk = "dbo.Country.CountryID = " & SafeSqlNumber(Company.CountryID.CurrentValue) & ""
                    sSqlWrk = "SELECT dbo.Country.Name_Unused AS [Name_Unused] FROM dbo.Country INNER JOIN dbo.Agents ON dbo.Agents.CountryID = dbo.Country.CountryID"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    sSqlWrk = sSqlWrk & " ORDER BY dbo.Country.IsActiveWebsite DESC, dbo.Country.Name_Unused"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Company.CountryID.ViewValue = drWrk("Name_Unused")
                    Else
                        Company.CountryID.ViewValue = Company.CountryID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Company.CountryID.ViewValue = DBNull.Value
                End If
                Company.CountryID.ViewCustomAttributes = ""

                ' CityID
                If ew_NotEmpty(Company.CityID.CurrentValue) Then
                    ' Cities are looked up directly by CityID and ordered by name; the first row
                    ' read supplies the view value.
                    sFilterWrk = "[CityID] = " & SafeSqlNumber(Company.CityID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[City]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    sSqlWrk = sSqlWrk & " ORDER BY [Name_Unused] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Company.CityID.ViewValue = drWrk("Name_Unused")
                    Else
                        Company.CityID.ViewValue = Company.CityID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Company.CityID.ViewValue = DBNull.Value
                End If
                Company.CityID.ViewCustomAttributes = ""

                ' CompanyLogo
                If Not IsDBNull(Company.CompanyLogo.Upload.DbValue) Then
                    Company.CompanyLogo.ViewValue = Company.CompanyLogo.Upload.DbValue
                Else
                    Company.CompanyLogo.ViewValue = ""
                End If
                Company.CompanyLogo.ViewCustomAttributes = ""

                ' WebSite
                Company.WebSite.ViewValue = Company.WebSite.CurrentValue
                Company.WebSite.ViewCustomAttributes = ""

                ' Email
                Company.zEmail.ViewValue = Company.zEmail.CurrentValue
                Company.zEmail.ViewCustomAttributes = ""

                ' SenderEmail
                Company.SenderEmail.ViewValue = Company.SenderEmail.CurrentValue
                Company.SenderEmail.ViewCustomAttributes = ""

                ' SenderName
                Company.SenderName.ViewValue = Company.SenderName.CurrentValue
                Company.SenderName.ViewCustomAttributes = ""

                ' BCC
                Company.BCC.ViewValue = Company.BCC.CurrentValue
                Company.BCC.ViewCustomAttributes = ""

                ' HotLine
                Company.HotLine.ViewValue = Company.HotLine.CurrentValue
                Company.HotLine.ViewCustomAttributes = ""

                ' Phone
                Company.Phone.ViewValue = Company.Phone.CurrentValue
                Company.Phone.ViewCustomAttributes = ""

                ' Fax
                Company.Fax.ViewValue = Company.Fax.CurrentValue
                Company.Fax.ViewCustomAttributes = ""

                ' GoogleMap
                Company.GoogleMap.ViewValue = Company.GoogleMap.CurrentValue
                Company.GoogleMap.ViewCustomAttributes = ""

                ' CreateDate
                Company.CreateDate.ViewValue = Company.CreateDate.CurrentValue
                ' CreateDate is shown in date format 7; Date_Add and Date_Edit below use format
                ' 11, the same formats LoadFormValues unformats them with.
                Company.CreateDate.ViewValue = ew_FormatDateTime(Company.CreateDate.ViewValue, 7)
                Company.CreateDate.ViewCustomAttributes = ""

                ' Address
                Company.Address.ViewValue = Company.Address.CurrentValue
                Company.Address.ViewCustomAttributes = ""

                ' BestOffers_OfferActivation
                If System.Convert.ToString(Company.BestOffers_OfferActivation.CurrentValue) = "1" Then
                    Company.BestOffers_OfferActivation.ViewValue = IIf(Company.BestOffers_OfferActivation.FldTagCaption(1) <> "", Company.BestOffers_OfferActivation.FldTagCaption(1), "Y")
                Else
                    Company.BestOffers_OfferActivation.ViewValue = IIf(Company.BestOffers_OfferActivation.FldTagCaption(2) <> "", Company.BestOffers_OfferActivation.FldTagCaption(2), "N")
                End If
                Company.BestOffers_OfferActivation.ViewCustomAttributes = ""

                ' UmrahPrice_OfferActivation
                If System.Convert.ToString(Company.UmrahPrice_OfferActivation.CurrentValue) = "1" Then
                    Company.UmrahPrice_OfferActivation.ViewValue = IIf(Company.UmrahPrice_OfferActivation.FldTagCaption(1) <> "", Company.UmrahPrice_OfferActivation.FldTagCaption(1), "Y")
                Else
                    Company.UmrahPrice_OfferActivation.ViewValue = IIf(Company.UmrahPrice_OfferActivation.FldTagCaption(2) <> "", Company.UmrahPrice_OfferActivation.FldTagCaption(2), "N")
                End If
                Company.UmrahPrice_OfferActivation.ViewCustomAttributes = ""

                ' GoogleAnalytics
                Company.GoogleAnalytics.ViewValue = Company.GoogleAnalytics.CurrentValue
                Company.GoogleAnalytics.ViewCustomAttributes = ""

                ' BrawserTitle
                Company.BrawserTitle.ViewValue = Company.BrawserTitle.CurrentValue
                Company.BrawserTitle.ViewCustomAttributes = ""

                ' MetaKeyword
                Company.MetaKeyword.ViewValue = Company.MetaKeyword.CurrentValue
                Company.MetaKeyword.ViewCustomAttributes = ""

                ' MetaDescription
                Company.MetaDescription.ViewValue = Company.MetaDescription.CurrentValue
                Company.MetaDescription.ViewCustomAttributes = ""

                ' Show_The_Travel_System_Website
                If System.Convert.ToString(Company.Show_The_Travel_System_Website.CurrentValue) = "1" Then
                    Company.Show_The_Travel_System_Website.ViewValue = IIf(Company.Show_The_Travel_System_Website.FldTagCaption(1) <> "", Company.Show_The_Travel_System_Website.FldTagCaption(1), "Y")
                Else
                    Company.Show_The_Travel_System_Website.ViewValue = IIf(Company.Show_The_Travel_System_Website.FldTagCaption(2) <> "", Company.Show_The_Travel_System_Website.FldTagCaption(2), "N")
                End If
                Company.Show_The_Travel_System_Website.ViewCustomAttributes = ""

                ' Special_The_Travel_System_Website
                If System.Convert.ToString(Company.Special_The_Travel_System_Website.CurrentValue) = "1" Then
                    Company.Special_The_Travel_System_Website.ViewValue = IIf(Company.Special_The_Travel_System_Website.FldTagCaption(1) <> "", Company.Special_The_Travel_System_Website.FldTagCaption(1), "Y")
                Else
                    Company.Special_The_Travel_System_Website.ViewValue = IIf(Company.Special_The_Travel_System_Website.FldTagCaption(2) <> "", Company.Special_The_Travel_System_Website.FldTagCaption(2), "N")
                End If
                Company.Special_The_Travel_System_Website.ViewCustomAttributes = ""

                ' CurrencyID
                If ew_NotEmpty(Company.CurrencyID.CurrentValue) Then
                    ' The currency name is looked up by CurrencyID, ordered by name, with the raw
                    ' ID as fallback when no row matches.
                    sFilterWrk = "[CurrencyID] = " & SafeSqlNumber(Company.CurrencyID.CurrentValue) & ""
                    sSqlWrk = "SELECT [Name_Unused] FROM [dbo].[Currency]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    sSqlWrk = sSqlWrk & " ORDER BY [Name_Unused] Asc"
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        Company.CurrencyID.ViewValue = drWrk("Name_Unused")
                    Else
                        Company.CurrencyID.ViewValue = Company.CurrencyID.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Company.CurrencyID.ViewValue = DBNull.Value
                End If
                Company.CurrencyID.ViewCustomAttributes = ""

                ' Views
                Company.Views.ViewValue = Company.Views.CurrentValue
                Company.Views.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(Company.UserID_Add.CurrentValue) Then
                    ' Audit user IDs are shown as the FullName from Users, with the raw ID when no
                    ' user matches; UserID_Edit below works the same way.
                    sFilterWrk = "[UserID] = " & SafeSqlNumber(Company.UserID_Add.CurrentValue) & ""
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
                        Company.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        Company.UserID_Add.ViewValue = Company.UserID_Add.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Company.UserID_Add.ViewValue = DBNull.Value
                End If
                Company.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                Company.Date_Add.ViewValue = Company.Date_Add.CurrentValue
                Company.Date_Add.ViewValue = ew_FormatDateTime(Company.Date_Add.ViewValue, 11)
                Company.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(Company.UserID_Edit.CurrentValue) Then
                    sFilterWrk = "[UserID] = " & SafeSqlNumber(Company.UserID_Edit.CurrentValue) & ""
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
                        Company.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        Company.UserID_Edit.ViewValue = Company.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Company.UserID_Edit.ViewValue = DBNull.Value
                End If
                Company.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                Company.Date_Edit.ViewValue = Company.Date_Edit.CurrentValue
                Company.Date_Edit.ViewValue = ew_FormatDateTime(Company.Date_Edit.ViewValue, 11)
                Company.Date_Edit.ViewCustomAttributes = ""

                ' Name_Unused
                Company.Name_Unused.LinkCustomAttributes = ""
                ' The Name_Unused link points at the website value: the view text when non-empty,
                ' otherwise the raw value, with target _blank; during an export the URL is made
                ' absolute.
                If Not IsDBNull(Company.WebSite.CurrentValue) Then
                    Company.Name_Unused.HrefValue = IIf(ew_NotEmpty(Company.WebSite.ViewValue), System.Convert.ToString(Company.WebSite.ViewValue), System.Convert.ToString(Company.WebSite.CurrentValue)) ' Add prefix/suffix
                    Company.Name_Unused.LinkAttrs("target") = "_blank" ' Add target
                    If Company.Export <> "" Then Company.Name_Unused.HrefValue = ew_ConvertFullUrl(System.Convert.ToString(Company.Name_Unused.HrefValue))
                Else
                    Company.Name_Unused.HrefValue = ""
                End If
                Company.Name_Unused.TooltipValue = ""

                ' CompanyCode
                Company.CompanyCode.LinkCustomAttributes = ""
                ' CompanyCode links to the Email field's value with a mailto: prefix, so a click
                ' opens a mail client instead of a page.
                If Not IsDBNull(Company.zEmail.CurrentValue) Then
                    Company.CompanyCode.HrefValue = "mailto:" & IIf(ew_NotEmpty(Company.zEmail.ViewValue), System.Convert.ToString(Company.zEmail.ViewValue), System.Convert.ToString(Company.zEmail.CurrentValue)) ' Add prefix/suffix
                    Company.CompanyCode.LinkAttrs("target") = "_blank" ' Add target
                    If Company.Export <> "" Then Company.CompanyCode.HrefValue = ew_ConvertFullUrl(System.Convert.ToString(Company.CompanyCode.HrefValue))
                Else
                    Company.CompanyCode.HrefValue = ""
                End If
                Company.CompanyCode.TooltipValue = ""

                ' AgentID
                Company.AgentID.LinkCustomAttributes = ""
                Company.AgentID.HrefValue = ""
                Company.AgentID.TooltipValue = ""

                ' CountryID
                Company.CountryID.LinkCustomAttributes = ""
                Company.CountryID.HrefValue = ""
                Company.CountryID.TooltipValue = ""

                ' CityID
                Company.CityID.LinkCustomAttributes = ""
                Company.CityID.HrefValue = ""
                Company.CityID.TooltipValue = ""

                ' CompanyLogo
                Company.CompanyLogo.LinkCustomAttributes = ""
                If Not IsDBNull(Company.CompanyLogo.Upload.DbValue) Then
                    ' The logo link is the web upload path followed by the view text, or the raw
                    ' current value when the view text is empty.
                    Company.CompanyLogo.HrefValue = ew_UploadPathEx(False, Company.CompanyLogo.UploadPath) & IIf(ew_NotEmpty(Company.CompanyLogo.ViewValue), System.Convert.ToString(Company.CompanyLogo.ViewValue), System.Convert.ToString(Company.CompanyLogo.CurrentValue)) ' Add prefix/suffix
                    Company.CompanyLogo.LinkAttrs("target") = "_blank" ' Add target
                    If Company.Export <> "" Then Company.CompanyLogo.HrefValue = ew_ConvertFullUrl(System.Convert.ToString(Company.CompanyLogo.HrefValue))
                Else
                    Company.CompanyLogo.HrefValue = ""
                End If
                Company.CompanyLogo.TooltipValue = ""

                ' WebSite
                Company.WebSite.LinkCustomAttributes = ""
                If Not IsDBNull(Company.WebSite.CurrentValue) Then
                    Company.WebSite.HrefValue = IIf(ew_NotEmpty(Company.WebSite.ViewValue), System.Convert.ToString(Company.WebSite.ViewValue), System.Convert.ToString(Company.WebSite.CurrentValue)) ' Add prefix/suffix
                    Company.WebSite.LinkAttrs("target") = "_blank" ' Add target
                    If Company.Export <> "" Then Company.WebSite.HrefValue = ew_ConvertFullUrl(System.Convert.ToString(Company.WebSite.HrefValue))
                Else
                    Company.WebSite.HrefValue = ""
                End If
                Company.WebSite.TooltipValue = ""

                ' Email
                Company.zEmail.LinkCustomAttributes = ""
                If Not IsDBNull(Company.zEmail.CurrentValue) Then
                    ' The Email field's own link uses the bare address without a mailto: prefix,
                    ' unlike the CompanyCode link above.
                    Company.zEmail.HrefValue = IIf(ew_NotEmpty(Company.zEmail.ViewValue), System.Convert.ToString(Company.zEmail.ViewValue), System.Convert.ToString(Company.zEmail.CurrentValue)) ' Add prefix/suffix
                    Company.zEmail.LinkAttrs("target") = "_blank" ' Add target
                    If Company.Export <> "" Then Company.zEmail.HrefValue = ew_ConvertFullUrl(System.Convert.ToString(Company.zEmail.HrefValue))
                Else
                    Company.zEmail.HrefValue = ""
                End If
                Company.zEmail.TooltipValue = ""

                ' SenderEmail
                Company.SenderEmail.LinkCustomAttributes = ""
                Company.SenderEmail.HrefValue = ""
                Company.SenderEmail.TooltipValue = ""

                ' SenderName
                Company.SenderName.LinkCustomAttributes = ""
                Company.SenderName.HrefValue = ""
                Company.SenderName.TooltipValue = ""

                ' BCC
                Company.BCC.LinkCustomAttributes = ""
                Company.BCC.HrefValue = ""
                Company.BCC.TooltipValue = ""

                ' HotLine
                Company.HotLine.LinkCustomAttributes = ""
                Company.HotLine.HrefValue = ""
                Company.HotLine.TooltipValue = ""

                ' Phone
                Company.Phone.LinkCustomAttributes = ""
                Company.Phone.HrefValue = ""
                Company.Phone.TooltipValue = ""

                ' Fax
                Company.Fax.LinkCustomAttributes = ""
                Company.Fax.HrefValue = ""
                Company.Fax.TooltipValue = ""

                ' GoogleMap
                Company.GoogleMap.LinkCustomAttributes = ""
                Company.GoogleMap.HrefValue = ""
                Company.GoogleMap.TooltipValue = ""

                ' CreateDate
                Company.CreateDate.LinkCustomAttributes = ""
                Company.CreateDate.HrefValue = ""
                Company.CreateDate.TooltipValue = ""

                ' Address
                Company.Address.LinkCustomAttributes = ""
                Company.Address.HrefValue = ""
                Company.Address.TooltipValue = ""

                ' BestOffers_OfferActivation
                Company.BestOffers_OfferActivation.LinkCustomAttributes = ""
                Company.BestOffers_OfferActivation.HrefValue = ""
                Company.BestOffers_OfferActivation.TooltipValue = ""

                ' UmrahPrice_OfferActivation
                Company.UmrahPrice_OfferActivation.LinkCustomAttributes = ""
                Company.UmrahPrice_OfferActivation.HrefValue = ""
                Company.UmrahPrice_OfferActivation.TooltipValue = ""

                ' GoogleAnalytics
                Company.GoogleAnalytics.LinkCustomAttributes = ""
                Company.GoogleAnalytics.HrefValue = ""
                Company.GoogleAnalytics.TooltipValue = ""

                ' BrawserTitle
                Company.BrawserTitle.LinkCustomAttributes = ""
                Company.BrawserTitle.HrefValue = ""
                Company.BrawserTitle.TooltipValue = ""

                ' MetaKeyword
                Company.MetaKeyword.LinkCustomAttributes = ""
                Company.MetaKeyword.HrefValue = ""
                Company.MetaKeyword.TooltipValue = ""

                ' MetaDescription
                Company.MetaDescription.LinkCustomAttributes = ""
                Company.MetaDescription.HrefValue = ""
                Company.MetaDescription.TooltipValue = ""

                ' Show_The_Travel_System_Website
                Company.Show_The_Travel_System_Website.LinkCustomAttributes = ""
                Company.Show_The_Travel_System_Website.HrefValue = ""
                Company.Show_The_Travel_System_Website.TooltipValue = ""

                ' Special_The_Travel_System_Website
                Company.Special_The_Travel_System_Website.LinkCustomAttributes = ""
                Company.Special_The_Travel_System_Website.HrefValue = ""
                Company.Special_The_Travel_System_Website.TooltipValue = ""

                ' CurrencyID
                Company.CurrencyID.LinkCustomAttributes = ""
                Company.CurrencyID.HrefValue = ""
                Company.CurrencyID.TooltipValue = ""

                ' UserID_Add
                Company.UserID_Add.LinkCustomAttributes = ""
                Company.UserID_Add.HrefValue = ""
                Company.UserID_Add.TooltipValue = ""

                ' Date_Add
                Company.Date_Add.LinkCustomAttributes = ""
                Company.Date_Add.HrefValue = ""
                Company.Date_Add.TooltipValue = ""
            ElseIf Company.RowType = EW_ROWTYPE_ADD Then ' Add row

                ' Name_Unused
                Company.Name_Unused.EditCustomAttributes = ""
                ' Text fields get an HTML-encoded copy of CurrentValue as EditValue, so values
                ' restored after a failed post back are redisplayed as text and not as markup.
                Company.Name_Unused.EditValue = ew_HtmlEncode(Company.Name_Unused.CurrentValue)

                ' CompanyCode
                Company.CompanyCode.EditCustomAttributes = ""
                Company.CompanyCode.EditValue = ew_HtmlEncode(Company.CompanyCode.CurrentValue)

                ' AgentID
                Company.AgentID.EditCustomAttributes = ""
                ' The agent list is queried for the currently selected agent only; with no
                ' selection the filter 0=1 returns no rows. For example, AgentID 5 yields just the
                ' placeholder and agent 5.
                If System.Convert.ToString(Company.AgentID.CurrentValue) = "" Then
                    sFilterWrk = "0=1"
                Else
                    sFilterWrk = "[AgentID] = " & SafeSqlNumber(Company.AgentID.CurrentValue) & ""
                End If
                ' The aliases DispFld, Disp2Fld to Disp4Fld and SelectFilterFld give every lookup
                ' list the same column names; the ones not used here are empty strings.
                sSqlWrk = "SELECT [AgentID], [AgentName_Unused] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM [dbo].[Agents]"
                sWhereWrk = ""
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                    sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then
                    sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                End If
                alwrk = Conn.GetRows(sSqlWrk)
                ' The placeholder row goes in at position 0 with positional keys: "0" for the
                ' empty value and "1" for the PleaseSelect label, so the list always has at least
                ' one entry.
                alwrk.Insert(0, New OrderedDictionary())
                CType(alwrk(0), OrderedDictionary).Add("0", "")
                CType(alwrk(0), OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                Company.AgentID.EditValue = alwrk

                ' CountryID
                Company.CountryID.EditCustomAttributes = ""
                If System.Convert.ToString(Company.CountryID.CurrentValue) = "" Then
                    sFilterWrk = "0=1"
                Else
                    sFilterWrk = "dbo.Country.CountryID = " & SafeSqlNumber(Company.CountryID.CurrentValue) & ""
                End If
                ' SelectFilterFld carries the joined agent's ID, tying each country option to an
                ' agent; the placeholder gets a third, empty entry under key "2", which the agent
                ' and currency placeholders lack.
                sSqlWrk = "SELECT dbo.Country.CountryID, dbo.Country.Name_Unused AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], dbo.Agents.AgentID AS [SelectFilterFld] FROM dbo.Country INNER JOIN dbo.Agents ON dbo.Agents.CountryID = dbo.Country.CountryID"
                sWhereWrk = ""
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                    sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then
                    sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                End If
                sSqlWrk = sSqlWrk & " ORDER BY dbo.Country.IsActiveWebsite DESC, dbo.Country.Name_Unused"
                alwrk = Conn.GetRows(sSqlWrk)
                alwrk.Insert(0, New OrderedDictionary())
                CType(alwrk(0), OrderedDictionary).Add("0", "")
                CType(alwrk(0), OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                CType(alwrk(0), OrderedDictionary).Add("2", "")
                Company.CountryID.EditValue = alwrk

                ' CityID
                Company.CityID.EditCustomAttributes = ""
                If System.Convert.ToString(Company.CityID.CurrentValue) = "" Then
                    sFilterWrk = "0=1"
                Else
                    sFilterWrk = "[CityID] = " & SafeSqlNumber(Company.CityID.CurrentValue) & ""
                End If
                ' SelectFilterFld carries the city's CountryID, tying each city option to a
                ' country, and the placeholder again gets an empty "2" entry.
                sSqlWrk = "SELECT [CityID], [Name_Unused] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], [CountryID] AS [SelectFilterFld] FROM [dbo].[City]"
                sWhereWrk = ""
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                    sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then
                    sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                End If
                sSqlWrk = sSqlWrk & " ORDER BY [Name_Unused] Asc"
                alwrk = Conn.GetRows(sSqlWrk)
                alwrk.Insert(0, New OrderedDictionary())
                CType(alwrk(0), OrderedDictionary).Add("0", "")
                CType(alwrk(0), OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                CType(alwrk(0), OrderedDictionary).Add("2", "")
                Company.CityID.EditValue = alwrk

                ' CompanyLogo
                Company.CompanyLogo.EditCustomAttributes = ""
                ' The logo's edit value is the stored file name from the upload, or an empty
                ' string when none is stored.
                If Not IsDBNull(Company.CompanyLogo.Upload.DbValue) Then
                    Company.CompanyLogo.EditValue = Company.CompanyLogo.Upload.DbValue
                Else
                    Company.CompanyLogo.EditValue = ""
                End If

                ' WebSite
                Company.WebSite.EditCustomAttributes = ""
                Company.WebSite.EditValue = ew_HtmlEncode(Company.WebSite.CurrentValue)

                ' Email
                Company.zEmail.EditCustomAttributes = ""
                Company.zEmail.EditValue = ew_HtmlEncode(Company.zEmail.CurrentValue)

                ' SenderEmail
                Company.SenderEmail.EditCustomAttributes = ""
                Company.SenderEmail.EditValue = ew_HtmlEncode(Company.SenderEmail.CurrentValue)

                ' SenderName
                Company.SenderName.EditCustomAttributes = ""
                Company.SenderName.EditValue = ew_HtmlEncode(Company.SenderName.CurrentValue)

                ' BCC
                Company.BCC.EditCustomAttributes = ""
                Company.BCC.EditValue = ew_HtmlEncode(Company.BCC.CurrentValue)

                ' HotLine
                Company.HotLine.EditCustomAttributes = ""
                Company.HotLine.EditValue = ew_HtmlEncode(Company.HotLine.CurrentValue)

                ' Phone
                Company.Phone.EditCustomAttributes = ""
                Company.Phone.EditValue = ew_HtmlEncode(Company.Phone.CurrentValue)

                ' Fax
                Company.Fax.EditCustomAttributes = ""
                Company.Fax.EditValue = ew_HtmlEncode(Company.Fax.CurrentValue)

                ' GoogleMap
                Company.GoogleMap.EditCustomAttributes = ""
                Company.GoogleMap.EditValue = ew_HtmlEncode(Company.GoogleMap.CurrentValue)

                ' Address
                Company.Address.EditCustomAttributes = ""
                Company.Address.EditValue = ew_HtmlEncode(Company.Address.CurrentValue)

                ' BestOffers_OfferActivation
                Company.BestOffers_OfferActivation.EditCustomAttributes = ""
                ' Two fixed options: "1" labelled with tag caption 1 or Yes, and "0" labelled with
                ' caption 2 or No; AddRow passes the chosen value through ew_ConvertToBool before
                ' storing it.
                alwrk = New ArrayList()
                odwrk = New OrderedDictionary()
                odwrk.Add("0", "1")
                odwrk.Add("1", IIf(ew_NotEmpty(Company.BestOffers_OfferActivation.FldTagCaption(1)), Company.BestOffers_OfferActivation.FldTagCaption(1), "Yes"))
                alwrk.Add(odwrk)
                odwrk = New OrderedDictionary()
                odwrk.Add("0", "0")
                odwrk.Add("1", IIf(ew_NotEmpty(Company.BestOffers_OfferActivation.FldTagCaption(2)), Company.BestOffers_OfferActivation.FldTagCaption(2), "No"))
                alwrk.Add(odwrk)
                Company.BestOffers_OfferActivation.EditValue = alwrk

                ' UmrahPrice_OfferActivation
                Company.UmrahPrice_OfferActivation.EditCustomAttributes = ""
                alwrk = New ArrayList()
                odwrk = New OrderedDictionary()
                odwrk.Add("0", "1")
                odwrk.Add("1", IIf(ew_NotEmpty(Company.UmrahPrice_OfferActivation.FldTagCaption(1)), Company.UmrahPrice_OfferActivation.FldTagCaption(1), "Yes"))
                alwrk.Add(odwrk)
                odwrk = New OrderedDictionary()
                odwrk.Add("0", "0")
                odwrk.Add("1", IIf(ew_NotEmpty(Company.UmrahPrice_OfferActivation.FldTagCaption(2)), Company.UmrahPrice_OfferActivation.FldTagCaption(2), "No"))
                alwrk.Add(odwrk)
                Company.UmrahPrice_OfferActivation.EditValue = alwrk

                ' GoogleAnalytics
                Company.GoogleAnalytics.EditCustomAttributes = ""
                Company.GoogleAnalytics.EditValue = ew_HtmlEncode(Company.GoogleAnalytics.CurrentValue)

                ' BrawserTitle
                Company.BrawserTitle.EditCustomAttributes = ""
                Company.BrawserTitle.EditValue = ew_HtmlEncode(Company.BrawserTitle.CurrentValue)

                ' MetaKeyword
                Company.MetaKeyword.EditCustomAttributes = ""
                Company.MetaKeyword.EditValue = ew_HtmlEncode(Company.MetaKeyword.CurrentValue)

                ' MetaDescription
                Company.MetaDescription.EditCustomAttributes = ""
                Company.MetaDescription.EditValue = ew_HtmlEncode(Company.MetaDescription.CurrentValue)

                ' Show_The_Travel_System_Website
                Company.Show_The_Travel_System_Website.EditCustomAttributes = ""
                alwrk = New ArrayList()
                odwrk = New OrderedDictionary()
                odwrk.Add("0", "1")
                odwrk.Add("1", IIf(ew_NotEmpty(Company.Show_The_Travel_System_Website.FldTagCaption(1)), Company.Show_The_Travel_System_Website.FldTagCaption(1), "Yes"))
                alwrk.Add(odwrk)
                odwrk = New OrderedDictionary()
                odwrk.Add("0", "0")
                odwrk.Add("1", IIf(ew_NotEmpty(Company.Show_The_Travel_System_Website.FldTagCaption(2)), Company.Show_The_Travel_System_Website.FldTagCaption(2), "No"))
                alwrk.Add(odwrk)
                Company.Show_The_Travel_System_Website.EditValue = alwrk

                ' Special_The_Travel_System_Website
                Company.Special_The_Travel_System_Website.EditCustomAttributes = ""
                alwrk = New ArrayList()
                odwrk = New OrderedDictionary()
                odwrk.Add("0", "1")
                odwrk.Add("1", IIf(ew_NotEmpty(Company.Special_The_Travel_System_Website.FldTagCaption(1)), Company.Special_The_Travel_System_Website.FldTagCaption(1), "Yes"))
                alwrk.Add(odwrk)
                odwrk = New OrderedDictionary()
                odwrk.Add("0", "0")
                odwrk.Add("1", IIf(ew_NotEmpty(Company.Special_The_Travel_System_Website.FldTagCaption(2)), Company.Special_The_Travel_System_Website.FldTagCaption(2), "No"))
                alwrk.Add(odwrk)
                Company.Special_The_Travel_System_Website.EditValue = alwrk

                ' CurrencyID
                Company.CurrencyID.EditCustomAttributes = ""
                ' Unlike the other lookups, the currency list has no filter, so every currency is
                ' loaded, ordered by name, behind the placeholder.
                sFilterWrk = ""
                sSqlWrk = "SELECT [CurrencyID], [Name_Unused] AS [DispFld], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld], '' AS [SelectFilterFld] FROM [dbo].[Currency]"
                sWhereWrk = ""
                If sFilterWrk <> "" Then
                    If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                    sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                End If
                If sWhereWrk <> "" Then
                    sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                End If
                sSqlWrk = sSqlWrk & " ORDER BY [Name_Unused] Asc"
                alwrk = Conn.GetRows(sSqlWrk)
                alwrk.Insert(0, New OrderedDictionary())
                CType(alwrk(0), OrderedDictionary).Add("0", "")
                CType(alwrk(0), OrderedDictionary).Add("1", Language.Phrase("PleaseSelect"))
                Company.CurrencyID.EditValue = alwrk

                ' Add refer script
                ' Name_Unused
                If Not IsDBNull(Company.WebSite.CurrentValue) Then
                    ' The link setup repeats the view branch but prefers EditValue, which for
                    ' WebSite is the HTML-encoded text set above.
                    Company.Name_Unused.HrefValue = IIf(ew_NotEmpty(Company.WebSite.EditValue), System.Convert.ToString(Company.WebSite.EditValue), System.Convert.ToString(Company.WebSite.CurrentValue)) ' Add prefix/suffix
                    Company.Name_Unused.LinkAttrs("target") = "_blank" ' Add target
                    If Company.Export <> "" Then Company.Name_Unused.HrefValue = ew_ConvertFullUrl(System.Convert.ToString(Company.Name_Unused.HrefValue))
                Else
                    Company.Name_Unused.HrefValue = ""
                End If

                ' CompanyCode
                If Not IsDBNull(Company.zEmail.CurrentValue) Then
                    ' The mailto: link here is also built from the Email field's HTML-encoded
                    ' EditValue, falling back to the raw value when that is empty.
                    Company.CompanyCode.HrefValue = "mailto:" & IIf(ew_NotEmpty(Company.zEmail.EditValue), System.Convert.ToString(Company.zEmail.EditValue), System.Convert.ToString(Company.zEmail.CurrentValue)) ' Add prefix/suffix
                    Company.CompanyCode.LinkAttrs("target") = "_blank" ' Add target
                    If Company.Export <> "" Then Company.CompanyCode.HrefValue = ew_ConvertFullUrl(System.Convert.ToString(Company.CompanyCode.HrefValue))
                Else
                    Company.CompanyCode.HrefValue = ""
                End If

                ' AgentID
                Company.AgentID.HrefValue = ""

                ' CountryID
                Company.CountryID.HrefValue = ""

                ' CityID
                Company.CityID.HrefValue = ""

                ' CompanyLogo
                If Not IsDBNull(Company.CompanyLogo.Upload.DbValue) Then
                    ' The logo link again joins the web upload path with the file name, here taken
                    ' from EditValue first.
                    Company.CompanyLogo.HrefValue = ew_UploadPathEx(False, Company.CompanyLogo.UploadPath) & IIf(ew_NotEmpty(Company.CompanyLogo.EditValue), System.Convert.ToString(Company.CompanyLogo.EditValue), System.Convert.ToString(Company.CompanyLogo.CurrentValue)) ' Add prefix/suffix
                    Company.CompanyLogo.LinkAttrs("target") = "_blank" ' Add target
                    If Company.Export <> "" Then Company.CompanyLogo.HrefValue = ew_ConvertFullUrl(System.Convert.ToString(Company.CompanyLogo.HrefValue))
                Else
                    Company.CompanyLogo.HrefValue = ""
                End If

                ' WebSite
                If Not IsDBNull(Company.WebSite.CurrentValue) Then
                    Company.WebSite.HrefValue = IIf(ew_NotEmpty(Company.WebSite.EditValue), System.Convert.ToString(Company.WebSite.EditValue), System.Convert.ToString(Company.WebSite.CurrentValue)) ' Add prefix/suffix
                    Company.WebSite.LinkAttrs("target") = "_blank" ' Add target
                    If Company.Export <> "" Then Company.WebSite.HrefValue = ew_ConvertFullUrl(System.Convert.ToString(Company.WebSite.HrefValue))
                Else
                    Company.WebSite.HrefValue = ""
                End If

                ' Email
                If Not IsDBNull(Company.zEmail.CurrentValue) Then
                    Company.zEmail.HrefValue = IIf(ew_NotEmpty(Company.zEmail.EditValue), System.Convert.ToString(Company.zEmail.EditValue), System.Convert.ToString(Company.zEmail.CurrentValue)) ' Add prefix/suffix
                    Company.zEmail.LinkAttrs("target") = "_blank" ' Add target
                    If Company.Export <> "" Then Company.zEmail.HrefValue = ew_ConvertFullUrl(System.Convert.ToString(Company.zEmail.HrefValue))
                Else
                    Company.zEmail.HrefValue = ""
                End If

                ' SenderEmail
                Company.SenderEmail.HrefValue = ""

                ' SenderName
                Company.SenderName.HrefValue = ""

                ' BCC
                Company.BCC.HrefValue = ""

                ' HotLine
                Company.HotLine.HrefValue = ""

                ' Phone
                Company.Phone.HrefValue = ""

                ' Fax
                Company.Fax.HrefValue = ""

                ' GoogleMap
                Company.GoogleMap.HrefValue = ""

                ' CreateDate
                Company.CreateDate.HrefValue = ""

                ' Address
                Company.Address.HrefValue = ""

                ' BestOffers_OfferActivation
                Company.BestOffers_OfferActivation.HrefValue = ""

                ' UmrahPrice_OfferActivation
                Company.UmrahPrice_OfferActivation.HrefValue = ""

                ' GoogleAnalytics
                Company.GoogleAnalytics.HrefValue = ""

                ' BrawserTitle
                Company.BrawserTitle.HrefValue = ""

                ' MetaKeyword
                Company.MetaKeyword.HrefValue = ""

                ' MetaDescription
                Company.MetaDescription.HrefValue = ""

                ' Show_The_Travel_System_Website
                Company.Show_The_Travel_System_Website.HrefValue = ""

                ' Special_The_Travel_System_Website
                Company.Special_The_Travel_System_Website.HrefValue = ""

                ' CurrencyID
                Company.CurrencyID.HrefValue = ""

                ' UserID_Add
                Company.UserID_Add.HrefValue = ""

                ' Date_Add
                Company.Date_Add.HrefValue = ""
            End If
            ' Field titles are set only for add, edit and search rows; Row_Rendered then runs for
            ' every row type except the aggregate-init one.
            If Company.RowType = EW_ROWTYPE_ADD OrElse Company.RowType = EW_ROWTYPE_EDIT OrElse Company.RowType = EW_ROWTYPE_SEARCH Then ' Add / Edit / Search row
                Company.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If Company.RowType <> EW_ROWTYPE_AGGREGATEINIT Then
                Company.Row_Rendered()
            End If
        End Sub

        '
        ' Validate form
        '
        Public Function ValidateForm() As Boolean

            ' Initialize form error message
            gsFormError = ""

            ' Errors are collected in gsFormError instead of stopping at the first failure, so one
            ' post back reports every problem; the file type check runs on whatever name the
            ' upload holds.
            If Not ew_CheckFileType(Company.CompanyLogo.Upload.FileName) Then
                ew_AddMessage(gsFormError, Language.Phrase("WrongFileType"))
            End If
            ' Uploads are limited to 2000000 bytes. A 2500000-byte logo, for example, adds the
            ' MaxFileSize phrase with %s replaced by 2000000, while a size of 0 never triggers the
            ' check.
            If Company.CompanyLogo.Upload.FileSize > 0 AndAlso Company.CompanyLogo.Upload.FileSize > 2000000 Then
                If Company.CompanyLogo.Upload.FileSize > 2000000 Then
                    ew_AddMessage(gsFormError, Language.Phrase("MaxFileSize").Replace("%s", System.Convert.ToString(2000000)))
                End If
            End If
            ' The required fields are Name_Unused, CompanyCode, AgentID, CountryID, CityID and
            ' CurrencyID; each is checked on its posted FormValue and reported with its caption.
            If ew_Empty(Company.Name_Unused.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Company.Name_Unused.FldCaption)
            End If
            If ew_Empty(Company.CompanyCode.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Company.CompanyCode.FldCaption)
            End If
            If ew_Empty(Company.AgentID.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Company.AgentID.FldCaption)
            End If
            If ew_Empty(Company.CountryID.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Company.CountryID.FldCaption)
            End If
            If ew_Empty(Company.CityID.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Company.CityID.FldCaption)
            End If
            ' The logo is required only when the upload action is 3 and the upload holds no file
            ' value.
            If Company.CompanyLogo.Upload.Action = "3" AndAlso IsDBNull(Company.CompanyLogo.Upload.Value) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Company.CompanyLogo.FldCaption)
            End If
            If ew_Empty(Company.CurrencyID.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Company.CurrencyID.FldCaption)
            End If

            ' Validate detail grid
            If Company.CurrentDetailTable = "CompanyDictionary" AndAlso CompanyDictionary.DetailAdd Then
                CompanyDictionary_grid = New cCompanyDictionary_grid(Me.ParentPage)
                CompanyDictionary_grid.ValidateGridForm()
                CompanyDictionary_grid.Dispose()
            End If

            ' Return validate result
            ValidateForm = ew_Empty(gsFormError)

            ' Call Form_CustomValidate event
            Dim sFormCustomError As String = ""
            ' Form_CustomValidate runs only if the built-in checks passed, because AndAlso
            ' short-circuits; any text it hands back is appended to gsFormError, which Page_Main
            ' then sets as the failure message.
            ValidateForm = ValidateForm AndAlso Form_CustomValidate(sFormCustomError)
            ew_AddMessage(gsFormError, sFormCustomError)
            Return ValidateForm
        End Function

        '
        ' Add record
        '
        Public Function AddRow(ByVal RsOld As OrderedDictionary) As Boolean
            ' RsNew is filled from the current field values, Row_Inserting may veto, the logo file
            ' is written, the row is inserted and its new ID fetched, and with a detail table the
            ' grid rows are inserted in the same transaction. Returns True only if the master
            ' insert and any detail insert both succeed.
            AddRow = False

            ' Load db values from RsOld
            Dim RsNew As New OrderedDictionary()
            ' A transaction is opened only when a detail table is set, so master and detail rows
            ' are committed or rolled back together; without one no commit or rollback is issued
            ' anywhere below.
            If ew_NotEmpty(Company.CurrentDetailTable) Then
                Conn.BeginTrans()
            End If
            Try

                ' Field Name_Unused
                Company.Name_Unused.SetDbValue(RsNew, Company.Name_Unused.CurrentValue, "", False)

                ' Field CompanyCode
                Company.CompanyCode.SetDbValue(RsNew, Company.CompanyCode.CurrentValue, DBNull.Value, False)

                ' Field AgentID
                Company.AgentID.SetDbValue(RsNew, Company.AgentID.CurrentValue, DBNull.Value, False)

                ' Field CountryID
                Company.CountryID.SetDbValue(RsNew, Company.CountryID.CurrentValue, DBNull.Value, False)

                ' Field CityID
                Company.CityID.SetDbValue(RsNew, Company.CityID.CurrentValue, DBNull.Value, False)

                ' Field CompanyLogo
                If Company.CompanyLogo.Upload.Action = "1" Then
                    ' With upload action 1 the file name comes from the old record, that is the
                    ' copy source; without an old record the CompanyLogo entry is left out of
                    ' RsNew.
                    If Not RsOld Is Nothing Then
                        RsNew("CompanyLogo") = RsOld("CompanyLogo")
                    End If
                ElseIf Company.CompanyLogo.Upload.Action = "2" OrElse Company.CompanyLogo.Upload.Action = "3" Then
                    ' Actions 2 and 3 use the uploaded file: no value stores DBNull, otherwise
                    ' ew_UploadFileNameEx builds the name from the physical upload folder and the
                    ' uploaded file name.
                    If IsDBNull(Company.CompanyLogo.Upload.Value) Then
                        RsNew("CompanyLogo") = DBNull.Value
                    Else
                        RsNew("CompanyLogo") = ew_UploadFileNameEx(ew_UploadPathEx(True, Company.CompanyLogo.UploadPath), Company.CompanyLogo.Upload.FileName)
                    End If
                End If

                ' Field WebSite
                Company.WebSite.SetDbValue(RsNew, Company.WebSite.CurrentValue, DBNull.Value, False)

                ' Field Email
                Company.zEmail.SetDbValue(RsNew, Company.zEmail.CurrentValue, DBNull.Value, False)

                ' Field SenderEmail
                Company.SenderEmail.SetDbValue(RsNew, Company.SenderEmail.CurrentValue, DBNull.Value, False)

                ' Field SenderName
                Company.SenderName.SetDbValue(RsNew, Company.SenderName.CurrentValue, DBNull.Value, False)

                ' Field BCC
                Company.BCC.SetDbValue(RsNew, Company.BCC.CurrentValue, DBNull.Value, False)

                ' Field HotLine
                Company.HotLine.SetDbValue(RsNew, Company.HotLine.CurrentValue, DBNull.Value, False)

                ' Field Phone
                Company.Phone.SetDbValue(RsNew, Company.Phone.CurrentValue, DBNull.Value, False)

                ' Field Fax
                Company.Fax.SetDbValue(RsNew, Company.Fax.CurrentValue, DBNull.Value, False)

                ' Field GoogleMap
                Company.GoogleMap.SetDbValue(RsNew, Company.GoogleMap.CurrentValue, DBNull.Value, False)

                ' Field CreateDate
                Company.CreateDate.DbValue = ew_CurrentDateTime()
                ' CreateDate, UserID_Add and Date_Add ignore the form: the current time and the
                ' current user are set here, so posted values for them are discarded.
                RsNew("CreateDate") = Company.CreateDate.DbValue

                ' Field Address
                Company.Address.SetDbValue(RsNew, Company.Address.CurrentValue, DBNull.Value, False)

                ' Field BestOffers_OfferActivation
                Company.BestOffers_OfferActivation.SetDbValue(RsNew, ew_ConvertToBool(Company.BestOffers_OfferActivation.CurrentValue), DBNull.Value, False)

                ' Field UmrahPrice_OfferActivation
                Company.UmrahPrice_OfferActivation.SetDbValue(RsNew, ew_ConvertToBool(Company.UmrahPrice_OfferActivation.CurrentValue), DBNull.Value, False)

                ' Field GoogleAnalytics
                Company.GoogleAnalytics.SetDbValue(RsNew, Company.GoogleAnalytics.CurrentValue, DBNull.Value, False)

                ' Field BrawserTitle
                Company.BrawserTitle.SetDbValue(RsNew, Company.BrawserTitle.CurrentValue, DBNull.Value, False)

                ' Field MetaKeyword
                Company.MetaKeyword.SetDbValue(RsNew, Company.MetaKeyword.CurrentValue, DBNull.Value, False)

                ' Field MetaDescription
                Company.MetaDescription.SetDbValue(RsNew, Company.MetaDescription.CurrentValue, DBNull.Value, False)

                ' Field Show_The_Travel_System_Website
                Company.Show_The_Travel_System_Website.SetDbValue(RsNew, ew_ConvertToBool(Company.Show_The_Travel_System_Website.CurrentValue), DBNull.Value, False)

                ' Field Special_The_Travel_System_Website
                Company.Special_The_Travel_System_Website.SetDbValue(RsNew, ew_ConvertToBool(Company.Special_The_Travel_System_Website.CurrentValue), DBNull.Value, False)

                ' Field CurrencyID
                Company.CurrencyID.SetDbValue(RsNew, Company.CurrencyID.CurrentValue, DBNull.Value, False)

                ' Field UserID_Add
                Company.UserID_Add.DbValue = CurrentUserID()
                RsNew("UserID_Add") = Company.UserID_Add.DbValue

                ' Field Date_Add
                Company.Date_Add.DbValue = ew_CurrentDateTime()
                RsNew("Date_Add") = Company.Date_Add.DbValue
            Catch e As Exception
                ' A failure while building RsNew returns before Row_Inserting, the file save and
                ' the insert, and rolls back the transaction begun above.
                If ew_NotEmpty(Company.CurrentDetailTable) Then Conn.RollbackTrans()
                FailureMessage = e.Message
                Return False
            End Try

            ' Call Row Inserting event
            If Company.Row_Inserting(RsOld, RsNew) Then
                ' The logo file is written only after Row_Inserting accepts the row. When the
                ' uploaded name equals the stored database name, it is saved with True and DbValue
                ' is cleared, so the delete step below leaves that file alone; otherwise it is
                ' saved with False under the name held in RsNew.
                If Not IsDBNull(Company.CompanyLogo.Upload.Value) Then
                    If ew_SameText(Company.CompanyLogo.Upload.FileName, Company.CompanyLogo.Upload.DbValue) Then
                        Company.CompanyLogo.Upload.SaveToFile(Company.CompanyLogo.UploadPath, RsNew("CompanyLogo"), True) ' Get new file
                        Company.CompanyLogo.Upload.DbValue = ""
                    Else
                        Company.CompanyLogo.Upload.SaveToFile(Company.CompanyLogo.UploadPath, RsNew("CompanyLogo"), False) ' Update real values only
                    End If
                End If
                ' For actions 2 and 3, the file named by the upload's database value is deleted
                ' from the physical upload folder; this happens before the insert is attempted.
                If Company.CompanyLogo.Upload.Action = "2" OrElse Company.CompanyLogo.Upload.Action = "3" Then
                    If ew_NotEmpty(Company.CompanyLogo.Upload.DbValue) Then
                        ew_DeleteFile(ew_UploadPathEx(True, Company.CompanyLogo.UploadPath) & Company.CompanyLogo.Upload.DbValue)
                    End If
                End If
                Try
                    ' An insert error becomes the failure message instead of propagating, and
                    ' AddRow stays False.
                    Company.Insert(RsNew)
                    AddRow = True
                Catch e As Exception
                    FailureMessage = e.Message
                    AddRow = False
                End Try
            Else
                ' A veto from Row_Inserting shows the table's CancelMessage when one was set,
                ' clearing it for later requests; otherwise it shows the generic InsertCancelled
                ' phrase.
                If Company.CancelMessage <> "" Then
                    FailureMessage = Company.CancelMessage
                    Company.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("InsertCancelled")
                End If
                AddRow = False
            End If
            If AddRow Then
                ' The new key is read back from the connection and copied into RsNew, so
                ' Row_Inserted and the detail insert both see it.
                Company.CompanyID.DbValue = Conn.GetLastInsertId()
                RsNew("CompanyID") = Company.CompanyID.DbValue
            End If

            ' Add detail records
            If AddRow Then
                ' The detail grid is bound to the new master key through its session value and
                ' inserted by a new grid object; its result replaces AddRow, so a failed grid
                ' insert also rolls back the master row.
                If Company.CurrentDetailTable = "CompanyDictionary" AndAlso CompanyDictionary.DetailAdd Then
                    CompanyDictionary.CompanyID.SessionValue = Company.CompanyID.CurrentValue ' Set master key
                    ParentPage.CompanyDictionary_grid = New cCompanyDictionary_grid(Me.ParentPage)
                    AddRow = ParentPage.CompanyDictionary_grid.GridInsert() ' Insert
                    ParentPage.CompanyDictionary_grid.Dispose()
                End If
            End If
            If ew_NotEmpty(Company.CurrentDetailTable) Then
                If AddRow Then
                    Conn.CommitTrans() ' Commit transaction
                Else
                    Conn.RollbackTrans() ' Rollback transaction
                End If
            End If

            ' Call Row Inserted event
            If AddRow Then
                ' Row_Inserted runs only after a successful insert and, with a detail table, after
                ' the commit.
                Company.Row_Inserted(RsOld, RsNew)
            End If

            ' Clean upload path if any
            Company.CompanyLogo.Upload.RemoveFromSession() ' Remove DbValue from Session
            ' Whether or not the add succeeded, the upload's session copy has been removed by this
            ' point.
            Return AddRow
        End Function

        ' Set up detail parms based on QueryString
        Public Sub SetUpDetailParms()

            ' Get the keys for master table
            Dim sDetailTblVar As String = ""
            ' A showdetail value in the query string wins and is stored as the current detail
            ' table; otherwise the table remembered from earlier is used. Only CompanyDictionary
            ' is recognised, and any other name leaves the detail objects untouched.
            If Not HttpContext.Current.Request.QueryString("showdetail") Is Nothing Then
                sDetailTblVar = ew_Get("showdetail")
                Company.CurrentDetailTable = sDetailTblVar
            Else
                sDetailTblVar = Company.CurrentDetailTable
            End If
            If ew_NotEmpty(sDetailTblVar) Then
                Select Case sDetailTblVar
                    Case "CompanyDictionary"
                        If CompanyDictionary Is Nothing Then
                            CompanyDictionary = New cCompanyDictionary(Me)
                        End If
                        ' With detail adding enabled, the grid goes into copy mode when the master
                        ' is a copy and into add mode otherwise, and starts at record 1. Its
                        ' CompanyID is marked as a detail key and bound to the master's current
                        ' CompanyID; AddRow sets the session value again from the new key after
                        ' the insert.
                        If CompanyDictionary.DetailAdd Then
                            If CopyRecord Then
                                CompanyDictionary.CurrentMode = "copy"
                            Else
                                CompanyDictionary.CurrentMode = "add"
                            End If
                            CompanyDictionary.CurrentAction = "gridadd"

                            ' Save current master table to detail table
                            CompanyDictionary.CurrentMasterTable = Company.TableVar
                            CompanyDictionary.StartRecordNumber = 1
                            CompanyDictionary.CompanyID.FldIsDetailKey = True
                            CompanyDictionary.CompanyID.CurrentValue = Company.CompanyID.CurrentValue
                            CompanyDictionary.CompanyID.SessionValue = CompanyDictionary.CompanyID.CurrentValue
                        End If
                End Select
            End If
        End Sub

        ' Page Load event
        Public Sub Page_Load()

            ' Write your page load codes here
        End Sub

        ' Page Unload event
        Public Sub Page_Unload()

            ' Write your page unload codes here
        End Sub

        ' Page Redirecting event
        Public Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing event
        ' type = ""|"success"|"failure"
        Public Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        ' Page Render event
        Public Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Public Sub Page_DataRendered(ByRef footer As String)
        End Sub

        ' Form Custom Validate event
        Public Function Form_CustomValidate(ByRef CustomError As String) As Boolean

            ' Return error message in CustomError
            Return True
        End Function
    End Class ' End page class

End Class
