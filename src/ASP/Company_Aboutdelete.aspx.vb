' Renders a delete-confirmation screen for Company_About records inside the master page's Content
' area. The constructor fills shared state once: the string resource and the wrapped file
' dependencies. FrameworkInitialize then attaches that state and builds the control tree, which
' sets __RenderContent as the content's render delegate. __RenderContent loads the selected
' records and writes a post form. The form carries the table name, the action D and one hidden key
' per record, followed by a read-only grid row per record and a delete button.
Imports System.Web
Imports System.Web.UI

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class Company_Aboutdelete
    Inherits Global.Company_Aboutdelete

    ''' <summary>
    ''' Shared by every instance of the page, so the resource read and the dependency list run only
    ''' on the first construction, and later instances reuse the two fields below.
    ''' </summary>
    Private Shared __initialized As Boolean

    ''' <summary>
    ''' Holds the resource that WriteUTF8ResourceString slices in __RenderContent, once
    ''' FrameworkInitialize points the page at it.
    ''' </summary>
    Private Shared __stringResource As Object

    ''' <summary>
    ''' Wrapped form of the six paths below, handed to AddWrappedFileDependencies on every request.
    ''' </summary>
    Private Shared __fileDependencies As Object

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerNonUserCode()>
    Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Admin/Company_Aboutdelete.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' dependencies(5) declares six slots, indexes 0 to 5, one per path.
            Dim dependencies(5) As String
            dependencies(0) = "~/Admin/Company_Aboutdelete.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/Company_Aboutdelete.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            ' Set only after both shared fields are assigned, so the next instance finds them
            ' filled.
            __initialized = True
        End If
        Server.ScriptTimeout = 30000000
    End Sub

#End Region

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContent(ByVal __ctrl As Control)
        ' The content control renders by calling __RenderContent directly on the writer instead of
        ' rendering child controls.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderContent))
    End Sub

    Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        ' Writes a slice of the shared string resource, given by an offset and a length, rather
        ' than a string literal.
        Me.WriteUTF8ResourceString(__w, 11775, 574, True)
        __w.Write(vbCrLf & "Company_About_delete.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
        Me.WriteUTF8ResourceString(__w, 12349, 350, True)
        ' TotalRecs is checked right after loading, so a selection that matches no rows closes and
        ' disposes the recordset and passes the list page's URL to Page_Terminate.
        Company_About_delete.Recordset = Company_About_delete.LoadRecordset()
        If Company_About_delete.TotalRecs <= 0 Then
            If Company_About_delete.Recordset IsNot Nothing Then
                Company_About_delete.Recordset.Close()
                Company_About_delete.Recordset.Dispose()
            End If
            Company_About_delete.Page_Terminate("Company_Aboutlist.aspx")
        End If
        __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
        __w.Write(Language.Phrase("Delete"))
        __w.Write("&nbsp;")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(Company_About.TableCaption)
        __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
        __w.Write(Company_About.ReturnUrl)
        __w.Write(""">")
        __w.Write(Language.Phrase("GoBack"))
        __w.Write("</a></p>" & vbCrLf)
        Company_About_delete.ShowPageHeader()
        Company_About_delete.ShowMessage()
        __w.Write(vbCrLf & "<form method=""post"">" & vbCrLf &
                  "<p />" & vbCrLf &
                  "<input type=""hidden"" name=""t"" id=""t"" value=""Company_About"" />" & vbCrLf &
                  "<input type=""hidden"" name=""a_delete"" id=""a_delete"" value=""D"" />" & vbCrLf)
        Dim recKey As Object
        Dim keyValue As String
        ' Each key becomes one hidden key_m field. A composite key comes as a string array and is
        ' joined with commas, so {"3","7"} is written as "3,7". A single key goes through
        ' Convert.ToString, and either form is HTML-encoded before it goes into the value
        ' attribute.
        For Each recKey In Company_About_delete.RecKeys
            If IsArray(recKey) Then keyValue = String.Join(",", CType(recKey, String())) Else keyValue = Convert.ToString(recKey)
            __w.Write(vbCrLf & "<input type=""hidden"" name=""key_m"" id=""key_m"" value=""")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(keyValue))
            __w.Write(""" />" & vbCrLf)
        Next
        __w.Write(vbCrLf & "<table class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf &
                  "<div class=""ewGridMiddlePanel"">" & vbCrLf &
                  "<table cellspacing=""0"" class=""ewTable ewTableSeparate"">" & vbCrLf)
        __w.Write(Company_About.TableCustomInnerHtml)
        __w.Write(vbCrLf & vbTab & "<thead>" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(Company_About.Title_Unused.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(Company_About.Sort.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(Company_About.Show.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf & vbTab & "</thead>" & vbCrLf & vbTab & "<tbody>" & vbCrLf)
        ' Counts the rows written by the loop below, starting from zero for this request.
        Company_About_delete.RecCnt = 0
        Do While Company_About_delete.Recordset.Read()
            Company_About_delete.RecCnt += 1
            ' Clears attributes left from the previous row and sets view mode before this row's
            ' values are loaded and rendered, so each row's cell and view attributes come from its
            ' own data.
            Company_About.ResetAttrs()
            Company_About.RowType = EW_ROWTYPE_VIEW
            Company_About_delete.LoadRowValues(Company_About_delete.Recordset)
            Company_About_delete.RenderRow()
            __w.Write(vbCrLf & vbTab & "<tr")
            __w.Write(Company_About.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company_About.Title_Unused.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(Company_About.Title_Unused.ViewAttributes)
            __w.Write(">")
            __w.Write(Company_About.Title_Unused.ListViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company_About.Sort.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(Company_About.Sort.ViewAttributes)
            __w.Write(">")
            __w.Write(Company_About.Sort.ListViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company_About.Show.CellAttributes)
            __w.Write(">" & vbCrLf)
            ' Show is drawn as a disabled checkbox. It is ticked only when its current value's
            ' string form is exactly "1", so values such as "0" or "True" leave it unticked.
            If Convert.ToString(Company_About.Show.CurrentValue) = "1" Then
                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                __w.Write(Company_About.Show.ListViewValue)
                __w.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            Else
                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                __w.Write(Company_About.Show.ListViewValue)
                __w.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            End If
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        Loop
        ' The reader is closed and disposed only after every row has been read and written.
        Company_About_delete.Recordset.Close()
        Company_About_delete.Recordset.Dispose()
        __w.Write(vbCrLf & vbTab & "</tbody>" & vbCrLf &
                  "</table>" & vbCrLf &
                  "</div>" & vbCrLf &
                  "</td></tr></table>" & vbCrLf &
                  "<p />" & vbCrLf &
                  "<input type=""submit"" name=""Action"" id=""Action"" value=""")
        ' The button caption comes from the DeleteBtn phrase, passed through ew_BtnCaption.
        __w.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("DeleteBtn")))
        __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
        Company_About_delete.ShowPageFooter()
        __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf &
                  "<!--" & vbCrLf &
                  "// Write your table-specific startup script here" & vbCrLf &
                  "// document.write(""page loaded"");" & vbCrLf &
                  "//-->" & vbCrLf &
                  "</script>" & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As Company_Aboutdelete)
        ' Sets the response code page and the master page before any content is added.
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' The Content template is built lazily through __BuildControlContent, which installs the
        ' render delegate rather than adding controls.
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent)))
        Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' Points the page at the shared resource from offset 0, so the offsets used in
        ' __RenderContent count from its start.
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
        ' Ties this page to the six files listed in the constructor.
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -665225346
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
