' Renders a delete-confirmation page for FlightCompany records inside the master page's "Content"
' placeholder. The first construction builds a shared file-dependency list, and
' FrameworkInitialize attaches that list to every instance after building the control tree. The
' tree holds no child controls for the content: a template only installs RenderContent as a render
' delegate, so all markup is written at render time. RenderContent loads the recordset and writes
' one hidden key field per record key and one read-only table row per record. It then closes the
' recordset and writes the submit button that posts the delete action back. Recordset, counters
' and per-row field state live on the FlightCompany_delete and FlightCompany objects, which every
' step reads and writes.
Imports System.Web
Imports System.Web.UI

Namespace ASP
Public Class FlightCompanydelete
    Inherits Global.FlightCompanydelete

    ''' <summary>
    ''' Shared across all instances, so the dependency list is built only by the first constructor
    ''' that runs.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Wrapped dependency list built once and reused by every instance in FrameworkInitialize.
    ''' </summary>
    Private Shared __fileDependencies As Object

    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Admin/FlightCompanydelete.aspx"
        If Not __initialized Then
            ' Upper bound 5 gives six slots, indexes 0 through 5, one per path below.
            Dim dependencies(5) As String
            dependencies(0) = "~/Admin/FlightCompanydelete.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/FlightCompanydelete.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            ' Set only after the list is stored, so later constructions skip straight to the
            ' timeout line.
            __initialized = True
        End If
        ' Runs on every instance, not just the first.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Private Sub BuildControlContent(ByVal ctrl As Control)
        ' The placeholder's markup is produced solely by RenderContent when the page renders, not
        ' by parsed child controls.
        ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderContent))
    End Sub

    Private Sub RenderContent(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
        writer.Write(vbCrLf & "<!-- container (begin) -->" & vbCrLf & _
            "<div id=""ewContainer"">" & vbCrLf & _
            "<!-- header (begin) -->" & vbCrLf & _
            "<div id=""ewHeader"">" & vbCrLf & _
            "</div>" & vbCrLf & _
            "<!-- header (end) -->" & vbCrLf & _
            "<!-- content (begin) -->" & vbCrLf & _
            "<div id=""ewContent"">" & vbCrLf & _
            "  <div valign=""top"">" & vbCrLf & _
            "  <!-- left column (begin) -->" & vbCrLf & _
            "  <div id=""ewLeftColumn"">" & vbCrLf & _
            "  </div>" & vbCrLf & _
            "  <!-- left column (end) -->" & vbCrLf & _
            " <!-- right column (begin) -->" & vbCrLf & _
            "  <div id=""ewRightColumn"">" & vbCrLf & _
            "  <!-- Page Content (begin) -->" & vbCrLf & _
            "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & _
            "<!--")
        writer.Write(vbCrLf & "FlightCompany_delete.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
        writer.Write("//-->" & vbCrLf & "</script>" & vbCrLf)
        ' The recordset must be loaded before TotalRecs is checked and before any row is written.
        FlightCompany_delete.Recordset = FlightCompany_delete.LoadRecordset
        ' With zero or negative TotalRecs, the recordset is closed and disposed first, then
        ' Page_Terminate is handed the list page.
        If FlightCompany_delete.TotalRecs <= 0 Then ' No record found, exit
            If Not FlightCompany_delete.Recordset Is Nothing Then
                FlightCompany_delete.Recordset.Close() : FlightCompany_delete.Recordset.Dispose()
            End If
            FlightCompany_delete.Page_Terminate("FlightCompanylist.aspx")
        End If
        writer.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
        writer.Write(Language.Phrase("Delete"))
        writer.Write("&nbsp;")
        writer.Write(Language.Phrase("TblTypeTABLE"))
        writer.Write(FlightCompany.TableCaption)
        writer.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
        writer.Write(FlightCompany.ReturnUrl)
        writer.Write(""">")
        writer.Write(Language.Phrase("GoBack"))
        writer.Write("</a></p>" & vbCrLf)
        FlightCompany_delete.ShowPageHeader()
        FlightCompany_delete.ShowMessage()
        ' The hidden t and a_delete fields tell the post handler which table and which action (D)
        ' the submitted keys belong to.
        writer.Write(vbCrLf & "<form method=""post"">" & vbCrLf & _
            "<p />" & vbCrLf & _
            "<input type=""hidden"" name=""t"" id=""t"" value=""FlightCompany"" />" & vbCrLf & _
            "<input type=""hidden"" name=""a_delete"" id=""a_delete"" value=""D"" />" & vbCrLf)
        ' Each key becomes its own key_m hidden input; a composite key arrives as a string array
        ' and is comma-joined, e.g. {"3","7"} gives "3,7", then HTML-encoded.
        For Each recKey As Object In FlightCompany_delete.RecKeys
            Dim keyValue As String
            If IsArray(recKey) Then
                keyValue = String.Join(",", CType(recKey, String()))
            Else
                keyValue = Convert.ToString(recKey)
            End If
            writer.Write(vbCrLf & "<input type=""hidden"" name=""key_m"" id=""key_m"" value=""")
            writer.Write(ew_HtmlEncode(keyValue))
            writer.Write(""" />" & vbCrLf)
        Next
        writer.Write(vbCrLf & "<table class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & _
            "<div class=""ewGridMiddlePanel"">" & vbCrLf & _
            "<table cellspacing=""0"" class=""ewTable ewTableSeparate"">" & vbCrLf)
        writer.Write(FlightCompany.TableCustomInnerHtml)
        ' Header cell order (Name_Unsed, Show, Sort) must match the data cell order written in the
        ' loop.
        writer.Write(vbCrLf & vbTab & "<thead>" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        writer.Write(FlightCompany.Name_Unsed.FldCaption)
        writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        writer.Write(FlightCompany.Show.FldCaption)
        writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        writer.Write(FlightCompany.Sort.FldCaption)
        writer.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf & vbTab & "</thead>" & vbCrLf & vbTab & "<tbody>" & vbCrLf)
        ' RecCnt restarts at zero and counts rows as they are read.
        FlightCompany_delete.RecCnt = 0
        Do While FlightCompany_delete.Recordset.Read
            FlightCompany_delete.RecCnt = FlightCompany_delete.RecCnt + 1

            ' Set row properties
            FlightCompany.ResetAttrs()
            FlightCompany.RowType = EW_ROWTYPE_VIEW

            ' Get the field contents
            FlightCompany_delete.LoadRowValues(FlightCompany_delete.Recordset)

            ' Render row
            FlightCompany_delete.RenderRow()
            writer.Write(vbCrLf & vbTab & "<tr")
            writer.Write(FlightCompany.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(FlightCompany.Name_Unsed.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(FlightCompany.Name_Unsed.ViewAttributes)
            writer.Write(">")
            writer.Write(FlightCompany.Name_Unsed.ListViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(FlightCompany.Show.CellAttributes)
            writer.Write(">" & vbCrLf)
            ' Only a current value whose string form is exactly "1" renders checked; any other
            ' value, including Nothing (which converts to ""), renders unchecked.
            If Convert.ToString(FlightCompany.Show.CurrentValue) = "1" Then
                writer.Write(vbCrLf & "<input type=""checkbox"" value=""")
                writer.Write(FlightCompany.Show.ListViewValue)
                ' The box is disabled, and a click resets the form, so the display cannot be
                ' changed.
                writer.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            Else
                writer.Write(vbCrLf & "<input type=""checkbox"" value=""")
                writer.Write(FlightCompany.Show.ListViewValue)
                writer.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            End If
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(FlightCompany.Sort.CellAttributes)
            writer.Write(">" & vbCrLf & "<div")
            writer.Write(FlightCompany.Sort.ViewAttributes)
            writer.Write(">")
            writer.Write(FlightCompany.Sort.ListViewValue)
            writer.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        Loop
        ' The recordset is released only after the last row has been read.
        FlightCompany_delete.Recordset.Close()
        FlightCompany_delete.Recordset.Dispose()
        writer.Write(vbCrLf & vbTab & "</tbody>" & vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & _
            "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & _
            "<input type=""submit"" name=""Action"" id=""Action"" value=""")
        ' The button's name, Action, and the form's post method send the hidden fields above back
        ' to this page.
        writer.Write(ew_BtnCaption(Language.Phrase("DeleteBtn")))
        writer.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
        FlightCompany_delete.ShowPageFooter()
        ' Startup script block with only commented-out content.
        writer.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & _
            "<!--" & vbCrLf & _
            "// Write your table-specific startup script here" & vbCrLf & _
            "// document.write(""page loaded"");" & vbCrLf & _
            "//-->" & vbCrLf & _
            "</script>" & vbCrLf)
    End Sub

    Private Sub BuildControlTree(ByVal ctrl As FlightCompanydelete)
        ' Code page and master page are set before InitializeCulture and before the content
        ' template is registered.
        ctrl.CodePage = 65001
        ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' The template name "Content" must match the ID of a ContentPlaceHolder in the master
        ' page.
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildControlContent)))
        Dim parser As IParserAccessor = ctrl
        ' Only a line-break literal is added to the page itself; visible output comes from the
        ' master page and the content template.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    ''' <summary>
    ''' Base initialization runs first, then the tree is built, then the shared dependencies from
    ''' the constructor are attached.
    ''' </summary>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    ''' <summary>
    ''' Returns a fixed value that identifies this page type.
    ''' </summary>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -665225346
    End Function

    ''' <summary>
    ''' Adds nothing beyond the base request handling.
    ''' </summary>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
