' The list of user types: a page of rows at a time, sorted by the column chosen, with each row's
' options; ?export=print shows all rows without pager and links.
Partial Public Class UserTypelist
    Inherits AspNetMaker9_Travel_System_Centralized
    Public UserType_list As cUserType_list

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        UserType_list = New cUserType_list(Me)
        CurrentPage = UserType_list
        UserType_list.Page_Init()
        Response.Buffer = True
        ew_Header(False)
        UserType_list.Page_Main()
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        If UserType_list IsNot Nothing Then UserType_list.Dispose()
    End Sub

    Public Class cUserType_list
        Inherits AspNetMakerPage
        Implements System.IDisposable
        Public Recordset As SqlDataReader
        ''' <summary>
        ''' TotalRecs is set by LoadRecordset and used by SetUpStartRec to clamp the start row, so
        ''' LoadRecordset must run first.
        ''' </summary>
        Public TotalRecs As Integer = 0
        ''' <summary>
        ''' StartRec is 1-based; after SetUpStartRec it is the first row of a page.
        ''' </summary>
        Public StartRec As Integer = 1
        Public StopRec As Integer
        ''' <summary>
        ''' The number of rows per page: 20, unless a RecPerPage value is kept in session.
        ''' </summary>
        Public DisplayRecs As Integer = 20
        Public RecCnt As Integer = 0
        Public RowCnt As Integer
        Public KeyCount As Integer
        Public Pager As cPrevNextPager
        Public ListOptions As New cListOptions()
        Public ExportOptions As cExportOptions
        Public SearchWhere As String = ""
        Public AddUrl As String = "UserTypeadd.aspx"
        Private OrderBy As String = ""

        Public ReadOnly Property UserType As cUserType
            Get
                Return ParentPage.UserType
            End Get
        End Property

        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "list"
            m_PageObjName = "UserType_list"
            m_PageObjTypeName = "cUserType_list"
            If Language Is Nothing Then Language = New cLanguage(Me)
            If ParentPage.UserType Is Nothing Then ParentPage.UserType = New cUserType(Me)
            m_TableName = "UserType"
            m_Table = UserType
            CurrentTable = UserType
            If Conn Is Nothing Then Conn = New cConnection()
            ' The export link points back to this page with export=print, which Page_Init reads
            ' into UserType.Export.
            ExportOptions = New cExportOptions(ew_CurrentPage() & "?export=print")
        End Sub

        ' The current page with its query separator, ready for "start=n"
        Public ReadOnly Property PageUrl As String
            Get
                Return ew_CurrentPage() & "?"
            End Get
        End Property

        Public ReadOnly Property RowIndex As Integer
            Get
                Return RowCnt
            End Get
        End Property

        ' Any signed-in user opens the list; without list permission it shows no rows
        Public Sub Page_Init()
            InitSecurity(Nothing, "")
            UserType.Export = ew_Get("export")
            ' Each row gets an edit slot and a delete slot, which RenderListOptions fills.
            ListOptions.Add("edit")
            ListOptions.Add("delete")
        End Sub

        ' The page size (?RecPerPage=, kept in session) and the sort order
        Public Sub Page_Main()
            ' The query string wins over the posted form. A value that is not an integer is
            ' ignored, and the page size kept in session stays.
            Dim recPerPage As String = If(ew_Get("RecPerPage") <> "", ew_Get("RecPerPage"), ObjForm.GetValue("RecPerPage"))
            If ew_NotEmpty(recPerPage) AndAlso ew_CheckInteger(recPerPage) Then
                UserType.SessionValue("RecPerPage") = CInt(recPerPage)
                ' A new page size restarts the list at the first row.
                UserType.SessionValue("Start") = 1
            End If
            If UserType.SessionValue("RecPerPage") IsNot Nothing Then DisplayRecs = CInt(UserType.SessionValue("RecPerPage"))
            ' A new sort also goes back to the first row. SetUpSortOrder gives the ORDER BY text,
            ' which is empty when there is no sort.
            If ew_Get("order") <> "" Then UserType.SessionValue("Start") = 1
            OrderBy = UserType.SetUpSortOrder()
        End Sub

        ' All rows in the sort order; without list permission, none
        Public Function LoadRecordset() As SqlDataReader
            If Not Security.CanList Then Return Nothing
            ' The count is a separate query that runs before the reader opens; it counts every
            ' row, since no filter is applied.
            TotalRecs = Convert.ToInt32(Conn.ExecuteScalar("SELECT COUNT(*) FROM [dbo].[UserType]"))
            Return Conn.GetDataReader("SELECT * FROM [dbo].[UserType]" & If(OrderBy <> "", " ORDER BY " & OrderBy, ""))
        End Function

        ' The first row of the page: ?start=n, ?pageno=n, else the one kept in session
        Public Sub SetUpStartRec()
            ' Example with DisplayRecs 20: start=27 becomes 21, and pageno=3 gives 41. With
            ' neither, the start kept in session is used, then clamped and moved to its page's
            ' first row.
            If ew_CheckInteger(ew_Get("start")) AndAlso ew_NotEmpty(ew_Get("start")) Then
                StartRec = CInt(ew_Get("start"))
            ElseIf ew_CheckInteger(ew_Get("pageno")) AndAlso ew_NotEmpty(ew_Get("pageno")) Then
                StartRec = (CInt(ew_Get("pageno")) - 1) * DisplayRecs + 1
            ElseIf UserType.SessionValue("Start") IsNot Nothing Then
                StartRec = CInt(UserType.SessionValue("Start"))
            End If
            ' With no rows TotalRecs is 0, so StartRec drops to 0 and the next line lifts it to 1.
            If StartRec > TotalRecs Then StartRec = TotalRecs
            If StartRec < 1 Then StartRec = 1
            ' Skipped when DisplayRecs is 0 or less, which avoids a division by zero.
            If DisplayRecs > 0 Then StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1
            ' The aligned start is kept for a later request that has neither start nor pageno.
            UserType.SessionValue("Start") = StartRec
        End Sub

        Public Sub LoadRowValues(dr As SqlDataReader)
            ' GetRow returns Nothing for a closed or missing reader, so dr must be open and on a
            ' row.
            Dim row As OrderedDictionary = Conn.GetRow(dr)
            UserType.UserTypeID.DbValue = row("UserTypeID")
            UserType.UserTypeName.DbValue = row("UserTypeName")
            UserType.Sort.DbValue = row("Sort")
            ' Show is normalized to "1" or "0".
            UserType.Show.DbValue = If(ew_ConvertToBool(row("Show")), "1", "0")
        End Sub

        Public Sub RenderRow()
            UserType.Row_Rendering()
            ' Only view rows get view values, and each one is the field's current value unchanged.
            If UserType.RowType = EW_ROWTYPE_VIEW Then
                For Each fld As cField In UserType.Fields
                    fld.ViewValue = fld.CurrentValue
                Next
            End If
            UserType.Row_Rendered()
        End Sub

        ' The row's edit and delete links, as the user may
        Public Sub RenderListOptions()
            ' The key is URL-encoded once and used in both links. A link the user may not use is
            ' set to empty, so its column stays but shows nothing.
            Dim key As String = ew_UrlEncode(UserType.UserTypeID.CurrentValue)
            ListOptions.SetBody("edit", If(Security.CanEdit, "<a href=""UserTypeedit.aspx?UserTypeID=" & key & """>" & Language.Phrase("EditLink") & "</a>", ""))
            ListOptions.SetBody("delete", If(Security.CanDelete, "<a href=""UserTypedelete.aspx?UserTypeID=" & key & """>" & Language.Phrase("DeleteLink") & "</a>", ""))
        End Sub


        Public Sub Dispose() Implements System.IDisposable.Dispose
            Page_Terminate("")
        End Sub
    End Class
End Class
