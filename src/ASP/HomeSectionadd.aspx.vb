' Renders the form for adding a HomeSection record inside the admin master page. The constructor
' caches a shared string resource and a file-dependency list once per application domain.
' FrameworkInitialize then points the page at that resource, builds a control tree whose one
' content template renders through __RenderContent, and registers the dependencies. At render time
' __RenderContent mixes slices of the cached resource with dynamic text: a client-side validation
' script, a heading and back link, one table row per visible HomeSection field, then the submit
' button and footer. Every caption, value and attribute is read from HomeSection as it stands when
' rendering starts.
Namespace ASP
    ''' <summary>
    ''' Inherits Global.HomeSectionadd, and the rendering below reads HomeSection, HomeSection_add,
    ''' Language and selwrk from that context.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class HomeSectionadd
        Inherits Global.HomeSectionadd

        ''' <summary>
        ''' Shared across all instances, so the resource read and the dependency list in the
        ''' constructor run only for the first instance built. Later instances reuse the two shared
        ''' fields below.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the static markup that WriteUTF8ResourceString slices by offset and length during
        ''' rendering.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Dependency list wrapped once in the constructor and handed to AddWrappedFileDependencies
        ''' for every instance in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode>
        Public Sub New()
            ' Set on every instance before the one-time block, because the path belongs to each
            ' page object and not to the shared cache.
            Me.AppRelativeVirtualPath = "~/Admin/HomeSectionadd.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' VB array bounds are inclusive, so dependencies(5) gives six slots, indices 0
                ' through 5, and each one is filled below. Adding a seventh file means raising the
                ' bound first.
                Dim dependencies(5) As String
                dependencies(0) = "~/Admin/HomeSectionadd.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/HomeSectionadd.aspx.vb"
                ' Wrapping happens once, and the result is kept in the shared field so later
                ' instances skip this work.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' The flag is set only after both shared fields are assigned, so the first
                ' instance cannot leave the flag set while either cache is still empty.
                __initialized = True
            End If
            ' ScriptTimeout is measured in seconds, so 30000000 allows about 347 days. This line
            ' sits outside the one-time block, so it applies to every request.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
            ' The content container created for the "Content" template renders by calling
            ' __RenderContent, not through its child controls. Everything the page shows inside
            ' the master page therefore comes from that method.
            __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf __RenderContent))
        End Sub

        ''' <summary>
        ''' The resource slices are contiguous: 6938+819=7757, 7757+327=8084, 8084+1111=9195,
        ''' 9195+1319=10514, 10514+453=10967, 10967+269=11236, 11236+269=11505. Reordering the
        ''' writes breaks the markup, because each slice continues text that the previous Write left
        ''' open. Slices inside a field's If block are skipped when that field is hidden.
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
            Me.WriteUTF8ResourceString(__w, 6938, 819, True)
            ' The caption goes inside a JavaScript string literal in the validation script, so it
            ' is passed through ew_JsEncode2 instead of being written raw.
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(HomeSection.Title_AR.FldCaption))
            Me.WriteUTF8ResourceString(__w, 7757, 327, True)
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(HomeSection.LinkAR.FldCaption))
            ' Each literal first closes the message string opened before it with `");`. It then
            ' starts the next check. For Sort_AR the script first requires a value and then,
            ' below, requires an integer.
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Sort_AR""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(HomeSection.Sort_AR.FldCaption))
            ' The integer check skips inputs whose type is hidden, so a Sort_AR value posted
            ' through a hidden field is not tested client-side.
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Sort_AR""];" & vbCrLf & vbTab & vbTab & "if (elm && elm.type != ""hidden"" && !ew_CheckInteger(elm.value)) // skip hidden field" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, """)
            ' The integer failure uses the field's own FldErrMsg. The required failure uses the
            ' EnterRequiredField phrase followed by the caption.
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(HomeSection.Sort_AR.FldErrMsg))
            ' Sort_EN repeats the Sort_AR pair of checks. The script finds each input by the x_
            ' prefix plus the field name, so renaming an input in the rows below also breaks its
            ' check.
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Sort_EN""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(HomeSection.Sort_EN.FldCaption))
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Sort_EN""];" & vbCrLf & vbTab & vbTab & "if (elm && elm.type != ""hidden"" && !ew_CheckInteger(elm.value)) // skip hidden field" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, """)
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_JsEncode2(HomeSection.Sort_EN.FldErrMsg))
            Me.WriteUTF8ResourceString(__w, 8084, 1111, True)
            ' Sets ValidateRequired on the client form object. The required-field checks written
            ' above depend on this flag being true.
            __w.Write(vbCrLf & "HomeSection_add.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 9195, 1319, True)
            ' Builds the heading from the localized "Add" phrase, a non-breaking space, the
            ' table-type phrase and the table caption.
            __w.Write(Language.Phrase("Add"))
            __w.Write("&nbsp;")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(HomeSection.TableCaption)
            __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
            ' ReturnUrl is written directly into the href of the back link.
            __w.Write(HomeSection.ReturnUrl)
            __w.Write(""">")
            __w.Write(Language.Phrase("GoBack"))
            __w.Write("</a></p>" & vbCrLf)
            ' Page header and message come after the back link and before the field table opened
            ' by the next resource slice.
            HomeSection_add.ShowPageHeader()
            HomeSection_add.ShowMessage()
            Me.WriteUTF8ResourceString(__w, 10514, 453, True)
            ' Every field row follows the same pattern. It is written only when the field is
            ' Visible, uses row id r_<field> and input name and id x_<field>, and is followed by
            ' the field's CustomMsg.
            If HomeSection.Position.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Position""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.Position.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.Position.CellAttributes)
                __w.Write("><span id=""el_Position"">" & vbCrLf & "<input type=""text"" name=""x_Position"" id=""x_Position"" size=""85"" value=""")
                ' EditValue is placed between the quotes of the value attribute as given, and
                ' EditAttributes is appended right after the closing quote.
                __w.Write(HomeSection.Position.EditValue)
                __w.Write("""")
                __w.Write(HomeSection.Position.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(HomeSection.Position.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If HomeSection.Title_AR.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Title_AR""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.Title_AR.FldCaption)
                ' The required marker appears only on Title_AR, LinkAR, Sort_AR and Sort_EN, the
                ' fields whose captions the validation script uses.
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.Title_AR.CellAttributes)
                __w.Write("><span id=""el_Title_AR"">" & vbCrLf & "<input type=""text"" name=""x_Title_AR"" id=""x_Title_AR"" size=""85"" value=""")
                __w.Write(HomeSection.Title_AR.EditValue)
                __w.Write("""")
                __w.Write(HomeSection.Title_AR.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(HomeSection.Title_AR.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If HomeSection.Title_EN.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Title_EN""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.Title_EN.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.Title_EN.CellAttributes)
                __w.Write("><span id=""el_Title_EN"">" & vbCrLf & "<input type=""text"" name=""x_Title_EN"" id=""x_Title_EN"" size=""85"" value=""")
                __w.Write(HomeSection.Title_EN.EditValue)
                __w.Write("""")
                __w.Write(HomeSection.Title_EN.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(HomeSection.Title_EN.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If HomeSection.Photo.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Photo""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.Photo.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.Photo.CellAttributes)
                ' old_x_Photo shows the current file, if any. new_x_Photo holds the
                ' keep/remove/replace choice and the file input.
                __w.Write("><span id=""el_Photo"">" & vbCrLf & "<div id=""old_x_Photo"">" & vbCrLf)
                ' When LinkAttributes is non-empty, the current file is wrapped in an anchor
                ' carrying those attributes. In both branches nothing is shown when the stored
                ' value is DBNull.
                If AspNetMaker9_Travel_System_Centralized.ew_NotEmpty(HomeSection.Photo.LinkAttributes) Then
                    If Not IsDBNull(HomeSection.Photo.Upload.DbValue) Then
                        __w.Write(vbCrLf & "<a")
                        __w.Write(HomeSection.Photo.LinkAttributes)
                        __w.Write(">")
                        __w.Write(HomeSection.Photo.EditValue)
                        __w.Write("</a>" & vbCrLf)
                    End If
                Else
                    If Not IsDBNull(HomeSection.Photo.Upload.DbValue) Then
                        __w.Write(HomeSection.Photo.EditValue)
                        __w.Write(vbCrLf)
                    End If
                End If
                __w.Write(vbCrLf & "</div>" & vbCrLf & "<div id=""new_x_Photo"">" & vbCrLf)
                ' A stored photo offers three radios, 1 Keep, 2 Remove and 3 Replace, with Keep
                ' checked by default.
                If Not IsDBNull(HomeSection.Photo.Upload.DbValue) Then
                    __w.Write(vbCrLf & "<label><input type=""radio"" name=""a_Photo"" id=""a_Photo"" value=""1"" checked=""checked"">")
                    __w.Write(Language.Phrase("Keep"))
                    __w.Write("</label>&nbsp;" & vbCrLf & "<label><input type=""radio"" name=""a_Photo"" id=""a_Photo"" value=""2"">")
                    __w.Write(Language.Phrase("Remove"))
                    __w.Write("</label>&nbsp;" & vbCrLf & "<label><input type=""radio"" name=""a_Photo"" id=""a_Photo"" value=""3"">")
                    __w.Write(Language.Phrase("Replace"))
                    __w.Write("</label><br />" & vbCrLf)
                Else
                    ' With no stored photo, a hidden a_Photo of 3 is posted instead, so any upload
                    ' is treated as a replace.
                    __w.Write(vbCrLf & "<input type=""hidden"" name=""a_Photo"" id=""a_Photo"" value=""3"">" & vbCrLf)
                End If
                ' This must run before EditAttributes is written on the next lines, or the handler
                ' would not reach the file input. Picking a file ticks a_Photo[2], the third radio
                ' (value 3, Replace). The guard makes the handler do nothing when only the hidden
                ' input exists.
                HomeSection.Photo.EditAttrs("onchange") = "if (this.form.a_Photo[2]) this.form.a_Photo[2].checked=true;"
                __w.Write(vbCrLf & "<input type=""file"" name=""x_Photo"" id=""x_Photo""")
                __w.Write(HomeSection.Photo.EditAttributes)
                __w.Write(">" & vbCrLf & "</div>" & vbCrLf & "</span>")
                __w.Write(HomeSection.Photo.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If HomeSection.Caption_AR.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Caption_AR""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.Caption_AR.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.Caption_AR.CellAttributes)
                __w.Write("><span id=""el_Caption_AR"">" & vbCrLf & "<input type=""text"" name=""x_Caption_AR"" id=""x_Caption_AR"" size=""85"" value=""")
                __w.Write(HomeSection.Caption_AR.EditValue)
                __w.Write("""")
                __w.Write(HomeSection.Caption_AR.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(HomeSection.Caption_AR.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If HomeSection.Caption_EN.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Caption_EN""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.Caption_EN.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.Caption_EN.CellAttributes)
                __w.Write("><span id=""el_Caption_EN"">" & vbCrLf & "<input type=""text"" name=""x_Caption_EN"" id=""x_Caption_EN"" size=""85"" value=""")
                __w.Write(HomeSection.Caption_EN.EditValue)
                __w.Write("""")
                __w.Write(HomeSection.Caption_EN.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(HomeSection.Caption_EN.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If HomeSection.Description_AR.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Description_AR""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.Description_AR.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.Description_AR.CellAttributes)
                ' Unlike the text inputs, the textarea takes its value as element content between
                ' the tags, after EditAttributes.
                __w.Write("><span id=""el_Description_AR"">" & vbCrLf & "<textarea name=""x_Description_AR"" id=""x_Description_AR"" cols=""35"" rows=""4""")
                __w.Write(HomeSection.Description_AR.EditAttributes)
                __w.Write(">")
                __w.Write(HomeSection.Description_AR.EditValue)
                __w.Write("</textarea>" & vbCrLf & "<script type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf)
                ' A read-only field gets an ew_ReadOnlyTextArea sized 35 columns by 4 rows, each
                ' scaled by the page's width and height multipliers.
                If HomeSection.Description_AR.ReadOnly Then
                    __w.Write(vbCrLf & "new ew_ReadOnlyTextArea('x_Description_AR', 35*_width_multiplier, 4*_height_multiplier);" & vbCrLf)
                Else
                    ' Otherwise a 269-byte resource slice supplies the editable-area script.
                    ' Description_EN uses its own slice of the same length at 11236.
                    Me.WriteUTF8ResourceString(__w, 10967, 269, True)
                End If
                __w.Write(vbCrLf & "-->" & vbCrLf & "</script>" & vbCrLf & "</span>")
                __w.Write(HomeSection.Description_AR.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If HomeSection.Description_EN.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Description_EN""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.Description_EN.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.Description_EN.CellAttributes)
                __w.Write("><span id=""el_Description_EN"">" & vbCrLf & "<textarea name=""x_Description_EN"" id=""x_Description_EN"" cols=""35"" rows=""4""")
                __w.Write(HomeSection.Description_EN.EditAttributes)
                __w.Write(">")
                __w.Write(HomeSection.Description_EN.EditValue)
                __w.Write("</textarea>" & vbCrLf & "<script type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf)
                If HomeSection.Description_EN.ReadOnly Then
                    __w.Write(vbCrLf & "new ew_ReadOnlyTextArea('x_Description_EN', 35*_width_multiplier, 4*_height_multiplier);" & vbCrLf)
                Else
                    Me.WriteUTF8ResourceString(__w, 11236, 269, True)
                End If
                __w.Write(vbCrLf & "-->" & vbCrLf & "</script>" & vbCrLf & "</span>")
                __w.Write(HomeSection.Description_EN.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If HomeSection.LinkAR.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_LinkAR""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.LinkAR.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.LinkAR.CellAttributes)
                __w.Write("><span id=""el_LinkAR"">" & vbCrLf & "<input type=""text"" name=""x_LinkAR"" id=""x_LinkAR"" size=""85"" value=""")
                __w.Write(HomeSection.LinkAR.EditValue)
                __w.Write("""")
                __w.Write(HomeSection.LinkAR.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(HomeSection.LinkAR.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If HomeSection.LinkEN.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_LinkEN""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.LinkEN.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.LinkEN.CellAttributes)
                __w.Write("><span id=""el_LinkEN"">" & vbCrLf & "<input type=""text"" name=""x_LinkEN"" id=""x_LinkEN"" size=""85"" value=""")
                __w.Write(HomeSection.LinkEN.EditValue)
                __w.Write("""")
                __w.Write(HomeSection.LinkEN.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(HomeSection.LinkEN.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If HomeSection.BootStrapIcon.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_BootStrapIcon""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.BootStrapIcon.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.BootStrapIcon.CellAttributes)
                ' BootStrapIcon, Sort_AR and Sort_EN use size 30, while the other text inputs use
                ' 85.
                __w.Write("><span id=""el_BootStrapIcon"">" & vbCrLf & "<input type=""text"" name=""x_BootStrapIcon"" id=""x_BootStrapIcon"" size=""30"" value=""")
                __w.Write(HomeSection.BootStrapIcon.EditValue)
                __w.Write("""")
                __w.Write(HomeSection.BootStrapIcon.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(HomeSection.BootStrapIcon.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If HomeSection.Sort_AR.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Sort_AR""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.Sort_AR.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.Sort_AR.CellAttributes)
                ' Sort_AR is the field checked for a required integer by the script at the top.
                ' The server writes whatever EditValue holds.
                __w.Write("><span id=""el_Sort_AR"">" & vbCrLf & "<input type=""text"" name=""x_Sort_AR"" id=""x_Sort_AR"" size=""30"" value=""")
                __w.Write(HomeSection.Sort_AR.EditValue)
                __w.Write("""")
                __w.Write(HomeSection.Sort_AR.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(HomeSection.Sort_AR.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If HomeSection.Sort_EN.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Sort_EN""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.Sort_EN.FldCaption)
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.Sort_EN.CellAttributes)
                __w.Write("><span id=""el_Sort_EN"">" & vbCrLf & "<input type=""text"" name=""x_Sort_EN"" id=""x_Sort_EN"" size=""30"" value=""")
                __w.Write(HomeSection.Sort_EN.EditValue)
                __w.Write("""")
                __w.Write(HomeSection.Sort_EN.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(HomeSection.Sort_EN.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If HomeSection.Show_AR.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Show_AR""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.Show_AR.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.Show_AR.CellAttributes)
                __w.Write("><span id=""el_Show_AR"">" & vbCrLf)
                ' selwrk is reassigned in both branches, so no checked state carries over from an
                ' earlier checkbox. For example, CurrentValue "1" gives ` checked="checked"`, and
                ' anything else gives an empty attribute.
                If AspNetMaker9_Travel_System_Centralized.ew_SameStr(HomeSection.Show_AR.CurrentValue, "1") Then selwrk = " checked=""checked""" Else selwrk = ""
                ' The checkbox always posts value 1 when ticked. An unticked box posts nothing for
                ' x_Show_AR.
                __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_Show_AR"" id=""x_Show_AR"" value=""1""")
                __w.Write(selwrk)
                __w.Write(HomeSection.Show_AR.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(HomeSection.Show_AR.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If HomeSection.Show_EN.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Show_EN""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.Show_EN.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.Show_EN.CellAttributes)
                __w.Write("><span id=""el_Show_EN"">" & vbCrLf)
                ' Show_EN uses the same comparison against "1" as Show_AR.
                If AspNetMaker9_Travel_System_Centralized.ew_SameStr(HomeSection.Show_EN.CurrentValue, "1") Then selwrk = " checked=""checked""" Else selwrk = ""
                __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_Show_EN"" id=""x_Show_EN"" value=""1""")
                __w.Write(selwrk)
                __w.Write(HomeSection.Show_EN.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(HomeSection.Show_EN.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If HomeSection.Special_AR.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Special_AR""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.Special_AR.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.Special_AR.CellAttributes)
                __w.Write("><span id=""el_Special_AR"">" & vbCrLf)
                ' Special_AR and Special_EN follow the same checkbox pattern, each overwriting
                ' selwrk before use.
                If AspNetMaker9_Travel_System_Centralized.ew_SameStr(HomeSection.Special_AR.CurrentValue, "1") Then selwrk = " checked=""checked""" Else selwrk = ""
                __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_Special_AR"" id=""x_Special_AR"" value=""1""")
                __w.Write(selwrk)
                __w.Write(HomeSection.Special_AR.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(HomeSection.Special_AR.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            If HomeSection.Special_EN.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_Special_EN""")
                __w.Write(HomeSection.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(HomeSection.Special_EN.FldCaption)
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(HomeSection.Special_EN.CellAttributes)
                __w.Write("><span id=""el_Special_EN"">" & vbCrLf)
                If AspNetMaker9_Travel_System_Centralized.ew_SameStr(HomeSection.Special_EN.CurrentValue, "1") Then selwrk = " checked=""checked""" Else selwrk = ""
                __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_Special_EN"" id=""x_Special_EN"" value=""1""")
                __w.Write(selwrk)
                __w.Write(HomeSection.Special_EN.EditAttributes)
                __w.Write(" />" & vbCrLf & "</span>")
                __w.Write(HomeSection.Special_EN.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' Closes the field table and its wrapping layout table, then opens the submit button
            ' named btnAction.
            __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
            ' The localized AddBtn phrase is passed through ew_BtnCaption before being placed in
            ' the button's value attribute.
            __w.Write(AspNetMaker9_Travel_System_Centralized.ew_BtnCaption(Language.Phrase("AddBtn")))
            __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
            ' Footer output comes after the form closes and before the final resource slice.
            HomeSection_add.ShowPageFooter()
            ' Last slice, from offset 11505 with length 270, ends the content region.
            Me.WriteUTF8ResourceString(__w, 11505, 270, True)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Private Sub __BuildControlTree(ByVal __ctrl As HomeSectionadd)
            ' Code page 65001 is UTF-8. It matches the UTF-8 resource slices written during
            ' rendering.
            __ctrl.CodePage = 65001
            ' The master page must be set before the content template is added, because the
            ' template fills the master's "Content" region.
            __ctrl.MasterPageFile = "masterpage.master"
            ' Culture is initialized while the tree is built, before any localized phrases are
            ' rendered.
            Me.InitializeCulture()
            ' Registers __BuildControlContent as the builder for the "Content" placeholder. That
            ' builder in turn attaches __RenderContent as the renderer.
            Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            ' The page's only direct child is a line break. All visible content goes through the
            ' master page template.
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialization runs first. The resource pointer and control tree are then
            ' applied on top of it.
            MyBase.FrameworkInitialize()
            ' The resource pointer must be set before rendering, since every
            ' WriteUTF8ResourceString call reads from it by offset.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' Each instance registers the shared dependency list built once in the constructor.
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed constant, so every instance reports the same hash code.
            Return 1802763528
        End Function

        <System.Diagnostics.DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Delegates the request pipeline unchanged to the base page.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
