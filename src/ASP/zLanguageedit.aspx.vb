' Renders the edit form for a single language record inside the Admin master page, writing most of
' the HTML directly instead of through child controls. The first instance created loads a string
' resource and a file-dependency list into shared fields, and every later instance reuses them.
' FrameworkInitialize then points the page at that resource, builds the control tree and attaches
' the dependencies. The tree's only content template installs RenderContent as the render
' delegate. RenderContent mixes stored markup slices with captions, values and attributes read
' from zLanguage, and calls zLanguage_edit for the header, message and footer at fixed points.
Imports AspNetMaker9_Travel_System_Centralized
Imports System
Imports System.Web.UI.WebControls
Imports System.Web.UI
Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class zLanguageedit
    Inherits Global.zLanguageedit

    ''' <summary>
    ''' Shared by all instances, so the resource read and dependency wrapping below run once. It is
    ''' set True only after both shared fields are filled.
    ''' </summary>
    Private Shared pageInitialized As Boolean
    ''' <summary>
    ''' Holds the static markup that RenderContent writes out in slices by offset and length.
    ''' </summary>
    Private Shared pageStringResource As Object
    Private Shared pageFileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Admin/zLanguageedit.aspx"
        If Not pageInitialized Then
            pageStringResource = Me.ReadStringResource()
            ' New String(5) creates six slots, indices 0 to 5, one for each assignment below.
            Dim dependencies As String() = New String(5) {}
            dependencies(0) = "~/Admin/zLanguageedit.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/zLanguageedit.aspx.vb"
            pageFileDependencies = Me.GetWrappedFileDependencies(dependencies)
            pageInitialized = True
        End If
        ' ScriptTimeout is measured in seconds and is set on every instance, outside the one-time
        ' block.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildControlContent(ByVal ctrl As Control)
        ' The control's normal rendering is replaced by RenderContent, so everything in the
        ' content region comes from writer calls.
        ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderContent))
    End Sub

    Private Sub RenderContent(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
        ' Writes 817 characters of the shared resource starting at offset 4126. The other calls to
        ' WriteUTF8ResourceString use the same pattern with their own offset and length.
        Me.WriteUTF8ResourceString(writer, 4126, 817, True)
        writer.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(zLanguage.LanguageName.FldCaption))
        Me.WriteUTF8ResourceString(writer, 4943, 1110, True)
        writer.Write(vbCrLf & "zLanguage_edit.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
        Me.WriteUTF8ResourceString(writer, 6053, 453, True)
        ' Title line: the Edit phrase, a non-breaking space, the view-type phrase, the table
        ' caption, then a back link to ReturnUrl.
        writer.Write(Language.Phrase("Edit"))
        writer.Write("&nbsp;")
        writer.Write(Language.Phrase("TblTypeVIEW"))
        writer.Write(zLanguage.TableCaption)
        writer.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
        writer.Write(zLanguage.ReturnUrl)
        writer.Write(""">")
        writer.Write(Language.Phrase("GoBack"))
        writer.Write("</a></p>" & vbCrLf)
        ' These calls happen between the back link and the form table, so any output they produce
        ' falls at that point in the sequence.
        zLanguage_edit.ShowPageHeader()
        zLanguage_edit.ShowMessage()
        Me.WriteUTF8ResourceString(writer, 6506, 432, True)
        ' Every field row follows the same pattern: a Visible guard, row id r_ plus the field
        ' name, a header cell with the caption, a data cell with CellAttributes, a span el_ plus
        ' the field name, and CustomMsg after the span. A field that is not visible drops its
        ' whole row.
        If zLanguage.LanguageID.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_LanguageID""")
            writer.Write(zLanguage.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(zLanguage.LanguageID.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(zLanguage.LanguageID.CellAttributes)
            writer.Write("><span id=""el_LanguageID"">" & vbCrLf & "<div")
            writer.Write(zLanguage.LanguageID.ViewAttributes)
            writer.Write(">")
            ' LanguageID is shown read-only in a div. The hidden input posts the HTML-encoded
            ' CurrentValue back as x_LanguageID.
            writer.Write(zLanguage.LanguageID.EditValue)
            writer.Write("</div>" & vbCrLf & "<input type=""hidden"" name=""x_LanguageID"" id=""x_LanguageID"" value=""")
            writer.Write(AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(zLanguage.LanguageID.CurrentValue))
            writer.Write(""" />" & vbCrLf & "</span>")
            writer.Write(zLanguage.LanguageID.CustomMsg)
            writer.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If zLanguage.LanguageName.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_LanguageName""")
            writer.Write(zLanguage.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(zLanguage.LanguageName.FldCaption)
            ' Only LanguageName gets the required indicator, and its caption is also the one
            ' placed in the script section above.
            writer.Write(Language.Phrase("FieldRequiredIndicator"))
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(zLanguage.LanguageName.CellAttributes)
            writer.Write("><span id=""el_LanguageName"">" & vbCrLf & "<input type=""text"" name=""x_LanguageName"" id=""x_LanguageName"" size=""30"" maxlength=""100"" value=""")
            writer.Write(zLanguage.LanguageName.EditValue)
            ' The value attribute is closed here, so EditAttributes is appended as separate
            ' attributes of the input.
            writer.Write("""")
            writer.Write(zLanguage.LanguageName.EditAttributes)
            writer.Write(" />" & vbCrLf & "</span>")
            writer.Write(zLanguage.LanguageName.CustomMsg)
            writer.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If zLanguage.LanguageCode.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_LanguageCode""")
            writer.Write(zLanguage.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(zLanguage.LanguageCode.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(zLanguage.LanguageCode.CellAttributes)
            ' Unlike the other text inputs, LanguageCode has no maxlength.
            writer.Write("><span id=""el_LanguageCode"">" & vbCrLf & "<input type=""text"" name=""x_LanguageCode"" id=""x_LanguageCode"" size=""30"" value=""")
            writer.Write(zLanguage.LanguageCode.EditValue)
            writer.Write("""")
            writer.Write(zLanguage.LanguageCode.EditAttributes)
            writer.Write(" />" & vbCrLf & "</span>")
            writer.Write(zLanguage.LanguageCode.CustomMsg)
            writer.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If zLanguage.Description.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_Description""")
            writer.Write(zLanguage.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(zLanguage.Description.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(zLanguage.Description.CellAttributes)
            ' Each text input sets its own maxlength: 100 for the name, 500 for the description
            ' and 50 for the icon.
            writer.Write("><span id=""el_Description"">" & vbCrLf & "<input type=""text"" name=""x_Description"" id=""x_Description"" size=""30"" maxlength=""500"" value=""")
            writer.Write(zLanguage.Description.EditValue)
            writer.Write("""")
            writer.Write(zLanguage.Description.EditAttributes)
            writer.Write(" />" & vbCrLf & "</span>")
            writer.Write(zLanguage.Description.CustomMsg)
            writer.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If zLanguage.LanguageIcon.Visible Then
            writer.Write(vbCrLf & vbTab & "<tr id=""r_LanguageIcon""")
            writer.Write(zLanguage.RowAttributes)
            writer.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            writer.Write(zLanguage.LanguageIcon.FldCaption)
            writer.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            writer.Write(zLanguage.LanguageIcon.CellAttributes)
            writer.Write("><span id=""el_LanguageIcon"">" & vbCrLf & "<input type=""text"" name=""x_LanguageIcon"" id=""x_LanguageIcon"" size=""30"" maxlength=""50"" value=""")
            writer.Write(zLanguage.LanguageIcon.EditValue)
            writer.Write("""")
            writer.Write(zLanguage.LanguageIcon.EditAttributes)
            writer.Write(" />" & vbCrLf & "</span>")
            writer.Write(zLanguage.LanguageIcon.CustomMsg)
            writer.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Closes the field table and its wrappers, then emits the single submit button btnAction,
        ' whose caption comes from the EditBtn phrase through ew_BtnCaption.
        writer.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
        writer.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("EditBtn")))
        writer.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
        ' Called after the form is closed, so footer output follows the submit button.
        zLanguage_edit.ShowPageFooter()
        ' Empty startup script block; it contains only comments and a commented-out write.
        writer.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub BuildControlTree(ByVal ctrl As zLanguageedit)
        ' 65001 is the UTF-8 code page, which matches the UTF-8 resource writes in RenderContent.
        ctrl.CodePage = 65001
        ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' Registers BuildControlContent for the master page placeholder named Content; this is the
        ' only place where RenderContent gets attached.
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildControlContent)))
        Dim parser As IParserAccessor = ctrl
        ' Adds a single line-break literal as the page's own parsed child.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' Has to run before rendering, because RenderContent reads its slices from this resource.
        ' The constructor has already filled pageStringResource by this point.
        Me.SetStringResourcePointer(pageStringResource, 0)
        BuildControlTree(Me)
        ' Attaches the six wrapped paths collected in the constructor to this instance.
        Me.AddWrappedFileDependencies(pageFileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -180999734
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Adds nothing; it passes the request straight to the base page.
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
