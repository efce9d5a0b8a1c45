' The table and field objects that the pages render and update rows through.
Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' HTML attributes of a row, cell or input, written as ' name="value"'
    Public Class cAttributes
        Inherits Dictionary(Of String, String)

        Public Sub New()
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub

        Public Function ToHtml(custom As String) As String
            Dim html As New StringBuilder()
            For Each attr As KeyValuePair(Of String, String) In Me
                If attr.Value <> "" Then html.Append(" " & attr.Key & "=""" & ew_HtmlEncode(attr.Value) & """")
            Next
            If ew_NotEmpty(custom) Then html.Append(" " & custom.Trim())
            Return html.ToString()
        End Function
    End Class

    '
    ' A table: its fields, the SQL of the rows asked for, the row events, and the writes.
    '
    Public Class cTable
        Implements IDisposable
        Public TableVar As String
        Public TableName As String
        Public TableCaption As String
        Public UseTokenInUrl As Boolean = False
        Public Export As String = ""
        Public TableCustomInnerHtml As String = ""
        Public ExportAll As Boolean = True
        Public AllowAddDeleteRow As Boolean = False
        Public GridAddRowCount As Integer = 0
        Public CssClass As String = ""
        Public CurrentMode As String = ""
        Public StartRecordNumber As Integer = 1
        Public DetailAdd As Boolean = True
        Public CurrentAction As String = ""
        Public EventCancelled As Boolean
        Public SendEmail As Boolean
        Public RowType As Integer
        Public CancelMessage As String = ""
        Public CurrentFilter As String = ""
        Public RowAttrs As New cAttributes()
        Public Fields As New List(Of cField)
        Protected Page As AspNetMakerPage
        Public ReadOnly KeyFieldNames As String()
        Protected DefaultOrderBy As String = ""

        Public Sub New(page As AspNetMakerPage, tableVar As String, tableName As String, tableCaption As String, ParamArray keyFieldNames As String())
            Me.Page = page
            Me.TableVar = tableVar
            Me.TableName = tableName
            Me.TableCaption = tableCaption
            Me.KeyFieldNames = keyFieldNames
        End Sub

        Protected Function AddField(name As String, fldType As Integer, caption As String) As cField
            Dim fld As New cField(TableVar, name, fldType, caption)
            Fields.Add(fld)
            Return fld
        End Function

        ' A field that holds the name of a file uploaded into the folder uploadPath
        Protected Function AddUploadField(name As String, caption As String, uploadPath As String) As cField
            Dim fld As cField = AddField(name, cField.TypeString, caption)
            fld.Upload = New cUpload(TableVar, name)
            fld.UploadPath = uploadPath
            Return fld
        End Function

        Private Function Field(name As String) As cField
            Return Fields.Find(Function(f) f.FldName = name)
        End Function

        ' The filter of the current row's key; a key that is not a number matches nothing.
        Public ReadOnly Property KeyFilter As String
            Get
                Dim parts As New List(Of String)
                For Each name As String In KeyFieldNames
                    Dim value As Object = Field(name).CurrentValue
                    If Not IsNumeric(value) Then Return "0=1"
                    parts.Add("[" & name & "] = " & ew_AdjustSql(value))
                Next
                Return String.Join(" AND ", parts)
            End Get
        End Property

        ' The rows of the current filter
        Public ReadOnly Property SQL As String
            Get
                Dim s As String = "SELECT * FROM [dbo].[" & TableName & "]"
                If CurrentFilter <> "" Then s &= " WHERE " & CurrentFilter
                If DefaultOrderBy <> "" Then s &= " ORDER BY " & DefaultOrderBy
                Return s
            End Get
        End Property

        ' Updates the current row (by its key) with the values of rnew
        Public Function Update(rnew As OrderedDictionary) As Integer
            Dim sets As New List(Of String)
            Dim values As New OrderedDictionary()
            For Each entry As DictionaryEntry In rnew
                sets.Add("[" & CStr(entry.Key) & "] = @" & CStr(entry.Key))
                values("@" & CStr(entry.Key)) = entry.Value
            Next
            Return Page.Conn.Execute("UPDATE [dbo].[" & TableName & "] SET " & String.Join(", ", sets) & " WHERE " & KeyCondition(values, Function(name) Field(name).CurrentValue), values)
        End Function

        ' The address that sorts the list by the field: ascending first, then the other way
        Public Function SortUrl(fld As cField) As String
            Return ew_CurrentPage() & "?order=" & ew_UrlEncode(fld.FldName) & "&ordertype=" & If(fld.Sort = "ASC", "DESC", "ASC")
        End Function

        ' Sorts by the field of ?order=, in the ?ordertype= direction, else the other way than
        ' before; the order is kept in session
        Public Function SetUpSortOrder() As String
            Dim order As String = ew_Get("order"), orderType As String = ew_Get("ordertype").ToUpperInvariant()
            Dim orderBy As String = ""
            For Each fld As cField In Fields
                If order <> "" Then fld.Sort = If(fld.FldName <> order, "", If(orderType = "ASC" OrElse orderType = "DESC", orderType, If(fld.Sort = "ASC", "DESC", "ASC")))
                If fld.Sort <> "" Then orderBy = "[" & fld.FldName & "] " & fld.Sort
            Next
            Return orderBy
        End Function

        ' Inserts a row of the values of rsnew
        Public Function Insert(rsnew As OrderedDictionary) As Integer
            Dim names As New List(Of String), values As New OrderedDictionary()
            For Each entry As DictionaryEntry In rsnew
                names.Add(CStr(entry.Key))
                values("@" & CStr(entry.Key)) = entry.Value
            Next
            Return Page.Conn.Execute("INSERT INTO [dbo].[" & TableName & "] ([" & String.Join("], [", names) & "]) VALUES (@" & String.Join(", @", names) & ")", values)
        End Function

        ' Deletes the row by its key
        Public Function Delete(row As OrderedDictionary) As Integer
            Dim values As New OrderedDictionary()
            Return Page.Conn.Execute("DELETE FROM [dbo].[" & TableName & "] WHERE " & KeyCondition(values, Function(name) row(name)), values)
        End Function

        ' The condition of a row's key, its values (by key field name) added to the parameters
        Private Function KeyCondition(values As OrderedDictionary, keyValue As Func(Of String, Object)) As String
            Dim where As New List(Of String)
            For Each name As String In KeyFieldNames
                where.Add("[" & name & "] = @key_" & name)
                values("@key_" & name) = keyValue(name)
            Next
            Return String.Join(" AND ", where)
        End Function

        Public ReadOnly Property RowAttributes As String
            Get
                Return RowAttrs.ToHtml("")
            End Get
        End Property

        ' Values kept for the table in this session
        Public Property SessionValue(name As String) As Object
            Get
                Return ew_Session(EW_PROJECT_NAME & "_" & TableVar & "_" & name)
            End Get
            Set(value As Object)
                ew_Session(EW_PROJECT_NAME & "_" & TableVar & "_" & name) = value
            End Set
        End Property

        ' The key of the row a page works on across its requests (the row an add page copies)
        Public Sub SetKey(name As String, value As Object)
            SessionValue("Key_" & name) = value
        End Sub

        Public Function GetKey(name As String) As Object
            Return SessionValue("Key_" & name)
        End Function

        ' The detail table shown with a master row, and the master of a detail table
        Public Property CurrentDetailTable As String
            Get
                Return Convert.ToString(SessionValue("DetailTable"))
            End Get
            Set(value As String)
                SessionValue("DetailTable") = value
            End Set
        End Property

        Public Property CurrentMasterTable As String
            Get
                Return Convert.ToString(SessionValue("MasterTable"))
            End Get
            Set(value As String)
                SessionValue("MasterTable") = value
            End Set
        End Property

        ' The query of a detail grid page: its mode and master
        Public ReadOnly Property DetailParms As String
            Get
                Return "mode=" & ew_UrlEncode(CurrentMode) & "&showmaster=" & ew_UrlEncode(CurrentMasterTable)
            End Get
        End Property

        ' The current row's key as a query string
        Private ReadOnly Property KeyUrl As String
            Get
                Return String.Join("&", KeyFieldNames.Select(Function(name) name & "=" & ew_UrlEncode(Field(name).CurrentValue)))
            End Get
        End Property

        ' The view page of the current row, with its detail rows or alone
        Public ReadOnly Property DetailUrl As String
            Get
                Return ViewUrl & "&showdetail=" & ew_UrlEncode(CurrentDetailTable)
            End Get
        End Property

        Public ReadOnly Property ViewUrl As String
            Get
                Return TableVar & "view.aspx?" & KeyUrl
            End Get
        End Property

        ' The page to go back to: the one set for the table in this session, else its list page
        Public Property ReturnUrl As String
            Get
                Dim url As String = Convert.ToString(SessionValue("return"))
                Return If(url = "", TableVar & "list.aspx", url)
            End Get
            Set(value As String)
                SessionValue("return") = value
            End Set
        End Property

        Public Sub ResetAttrs()
            RowAttrs.Clear()
            For Each fld As cField In Fields
                fld.CellAttrs.Clear() : fld.ViewAttrs.Clear() : fld.EditAttrs.Clear() : fld.LinkAttrs.Clear()
            Next
        End Sub

        ' A field with a title shows it as the tooltip of its input.
        Public Sub SetupFieldTitles()
            For Each fld As cField In Fields
                If fld.FldTitle <> "" Then fld.EditAttrs("title") = fld.FldTitle
            Next
        End Sub

        ' Row events
        Public Overridable Sub Row_Selecting(ByRef filter As String)
        End Sub

        Public Overridable Sub Row_Selected(row As OrderedDictionary)
        End Sub

        Public Overridable Sub Row_Rendering()
        End Sub

        Public Overridable Sub Row_Rendered()
        End Sub

        Public Overridable Function Row_Updating(rsold As OrderedDictionary, rsnew As OrderedDictionary) As Boolean
            Return True
        End Function

        Public Overridable Sub Row_Updated(rsold As OrderedDictionary, rsnew As OrderedDictionary)
        End Sub

        Public Overridable Function Row_Inserting(rsold As OrderedDictionary, rsnew As OrderedDictionary) As Boolean
            Return True
        End Function

        Public Overridable Sub Row_Inserted(rsold As OrderedDictionary, rsnew As OrderedDictionary)
        End Sub

        Public Overridable Function Row_Deleting(rs As OrderedDictionary) As Boolean
            Return True
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    '
    ' A field: its value as read, posted, shown and edited, and its HTML attributes.
    '
    Public Class cField
        Public Const TypeInteger As Integer = 3, TypeBoolean As Integer = 11, TypeDate As Integer = 135, TypeString As Integer = 202
        Public TblVar As String
        Public FldName As String
        Public FldType As Integer
        Public FldCaption As String
        Public FldTitle As String = ""
        Public FldIsDetailKey As Boolean
        Public [ReadOnly] As Boolean
        Public Visible As Boolean = True
        Public CurrentValue As Object
        Public OldValue As Object
        Public ViewValue As Object
        Public EditValue As Object
        Public HrefValue As String = ""
        Public TooltipValue As String = ""
        Public CustomMsg As String = ""
        Public FldErrMsg As String = ""
        Public Upload As cUpload
        Public UploadPath As String = ""
        Public ViewCustomAttributes As String = ""
        Public EditCustomAttributes As String = ""
        Public LinkCustomAttributes As String = ""
        Public CellAttrs As New cAttributes(), ViewAttrs As New cAttributes(), EditAttrs As New cAttributes(), LinkAttrs As New cAttributes()
        Private m_DbValue As Object
        Private m_FormValue As Object

        Public Sub New(tblVar As String, fldName As String, fldType As Integer, caption As String)
            Me.TblVar = tblVar
            Me.FldName = fldName
            Me.FldType = fldType
            Me.FldCaption = caption
            If fldType = TypeInteger Then FldErrMsg = "Incorrect integer - " & caption
        End Sub

        ' Setting the value read, posted or asked for makes it the current value too.
        Public Property DbValue As Object
            Get
                Return m_DbValue
            End Get
            Set(value As Object)
                m_DbValue = value
                CurrentValue = value
            End Set
        End Property

        Public Property FormValue As Object
            Get
                Return m_FormValue
            End Get
            Set(value As Object)
                m_FormValue = value
                CurrentValue = value
            End Set
        End Property

        Public WriteOnly Property QueryStringValue As Object
            Set(value As Object)
                CurrentValue = value
            End Set
        End Property

        ' The caption of the field's n-th value (of a checkbox or radio list); none has one here,
        ' so the pages show their own
        Public Function FldTagCaption(n As Integer) As String
            Return ""
        End Function

        ' The value of a detail table's master key, kept in session
        Public Property SessionValue As Object
            Get
                Return ew_Session(EW_PROJECT_NAME & "_" & TblVar & "_" & FldName & "_SessionValue")
            End Get
            Set(value As Object)
                ew_Session(EW_PROJECT_NAME & "_" & TblVar & "_" & FldName & "_SessionValue") = value
            End Set
        End Property

        ' The field's sort order in its list: "ASC", "DESC" or ""
        Public Property Sort As String
            Get
                Return Convert.ToString(ew_Session(EW_PROJECT_NAME & "_" & TblVar & "_Sort_" & FldName))
            End Get
            Set(value As String)
                ew_Session(EW_PROJECT_NAME & "_" & TblVar & "_Sort_" & FldName) = value
            End Set
        End Property

        ' The value shown in a list; an empty one keeps its cell
        Public ReadOnly Property ListViewValue As Object
            Get
                Return If(ew_Empty(ViewValue), "&nbsp;", ViewValue)
            End Get
        End Property

        Public ReadOnly Property CellAttributes As String
            Get
                Return CellAttrs.ToHtml("")
            End Get
        End Property

        Public ReadOnly Property ViewAttributes As String
            Get
                Return ViewAttrs.ToHtml(ViewCustomAttributes)
            End Get
        End Property

        Public ReadOnly Property EditAttributes As String
            Get
                Return EditAttrs.ToHtml(EditCustomAttributes)
            End Get
        End Property

        ' The link of the value shown: its address and attributes
        Public ReadOnly Property LinkAttributes As String
            Get
                Dim html As String = LinkAttrs.ToHtml(LinkCustomAttributes)
                If ew_NotEmpty(HrefValue) Then html = " href=""" & ew_HtmlEncode(HrefValue) & """" & html
                Return html
            End Get
        End Property

        ' Puts the value into the row to write, as the field's type; an empty value is the default.
        ' A read-only field is left out.
        Public Sub SetDbValue(rs As OrderedDictionary, value As Object, defaultValue As Object, skip As Boolean)
            If skip Then Return
            Dim v As Object = defaultValue
            If ew_NotEmpty(value) Then
                Select Case FldType
                    Case TypeInteger : If IsNumeric(value) Then v = Convert.ToInt32(value)
                    Case TypeBoolean : v = ew_ConvertToBool(value)
                    Case TypeDate : If IsDate(value) Then v = Convert.ToDateTime(value)
                    Case Else : v = value
                End Select
            End If
            m_DbValue = v
            rs(FldName) = v
        End Sub
    End Class

    Public Shared Function ew_ConvertToBool(value As Object) As Boolean
        Dim s As String = Convert.ToString(value).Trim()
        Return s = "1" OrElse s.Equals("true", StringComparison.OrdinalIgnoreCase) OrElse s.Equals("y", StringComparison.OrdinalIgnoreCase)
    End Function
End Class
