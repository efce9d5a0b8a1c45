Option Explicit On

Imports AspNetMaker9_Travel_System_Centralized

Namespace ASP
''' <summary>
''' Page class served for the company add form. It inherits the code-behind Global.Companyadd, which
''' supplies every value this class writes: Company, Company_add, CompanyDictionary, Language and
''' the ew_ helpers. This class only wires up the master page, the content template and the markup
''' output.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class Companyadd
    Inherits Global.Companyadd

    ''' <summary>
    ''' False until the first constructor call finishes loading the two shared fields below. Once it
    ''' is True, every later instance reuses those fields instead of reading them again.
    ''' </summary>
    Private Shared __initialized As Boolean

    ''' <summary>
    ''' Shared handle to the page's string resource. FrameworkInitialize points each instance at it,
    ''' and every WriteUTF8ResourceString call in __RenderContent reads its slice from this
    ''' resource, so it must be loaded before any rendering.
    ''' </summary>
    Private Shared __stringResource As Object

    ''' <summary>
    ''' Wrapped form of the six-file list built in the constructor. FrameworkInitialize adds it to
    ''' each instance, which ties this page to those files.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        ' Assigned on every construction, before the shared check, so each instance carries its
        ' own virtual path under the Admin folder, not just the first one.
        Me.AppRelativeVirtualPath = "~/Admin/Companyadd.aspx"
        If Not __initialized Then
            ' Read only while the flag is still False; later instances skip this read and use the
            ' cached value.
            __stringResource = Me.ReadStringResource()
            ' VB array bounds are upper bounds, so New String(5) gives six slots, indices 0
            ' through 5, one for each file assigned below. Adding a dependency means raising this
            ' bound as well, or the extra assignment goes out of range.
            Dim dependencies() As String = New String(5) {}
            dependencies(0) = "~/Admin/Companyadd.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/Companyadd.aspx.vb"
            ' The raw path array is wrapped once and kept in the shared field, so
            ' FrameworkInitialize can hand the same object to every instance.
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            ' Set last, after both shared fields are filled. A constructor that throws before this
            ' point leaves the flag False, so the next instance repeats the loading.
            __initialized = True
        End If
        ' Outside the shared block, so the script timeout (a number of seconds) is applied on
        ' every construction, not only the first.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
        ' Rendering of the "Content" placeholder is handed to __RenderContent through a render
        ' delegate. No child controls are built for it, so all markup for that region comes from
        ' that one method.
        __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf Me.__RenderContent))
    End Sub

    ''' <summary>
    ''' Writes the whole form body in a fixed order: validation script, heading and back link, one
    ''' table row per visible field, the optional detail grid, the submit button and the startup
    ''' scripts. Resource slices and literal strings interleave, so moving or dropping any Write
    ''' changes the emitted HTML or breaks the JavaScript.
    ''' </summary>
    Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
        ' Each WriteUTF8ResourceString writes the slice of the string resource at the given offset
        ' and length. The literal Writes between these slices continue the same script, so each
        ' caption lands inside a JavaScript string that the preceding text opened.
        Me.WriteUTF8ResourceString(__w, 22004, 794, True)
        ' Captions pass through ew_JsEncode2 because they sit inside a quoted JavaScript string.
        ' The next literal closes that string with "); and starts the next required-field check.
        __w.Write(ew_JsEncode2(Company.Name_Unused.FldCaption))
        ' Each check looks up the form element named "x" + infix + field name. If that element
        ' exists and ew_HasValue is false, it returns ew_OnError with the EnterRequiredField
        ' phrase, " - " and the caption. With an empty infix, the element looked up here is
        ' x_CompanyCode.
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_CompanyCode""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
        __w.Write(ew_JsEncode2(Company.CompanyCode.FldCaption))
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_AgentID""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
        __w.Write(ew_JsEncode2(Company.AgentID.FldCaption))
        ' Same check for x_CountryID. A missing element passes silently, because the test requires
        ' elm to be truthy first.
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_CountryID""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
        __w.Write(ew_JsEncode2(Company.CountryID.FldCaption))
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_CityID""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
        __w.Write(ew_JsEncode2(Company.CityID.FldCaption))
        ' From here the script text comes mostly from resource slices, with only the CompanyLogo
        ' and CurrencyID captions inserted between them.
        Me.WriteUTF8ResourceString(__w, 22798, 311, True)
        __w.Write(ew_JsEncode2(Company.CompanyLogo.FldCaption))
        Me.WriteUTF8ResourceString(__w, 23109, 337, True)
        __w.Write(ew_JsEncode2(Company.CurrencyID.FldCaption))
        Me.WriteUTF8ResourceString(__w, 23446, 1107, True)
        ' Sets ValidateRequired on the client-side Company_add object. It is written as a literal
        ' between two resource slices, so it stays inside the same script block.
        __w.Write(vbCrLf & "Company_add.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
        Me.WriteUTF8ResourceString(__w, 24553, 447, True)
        ' Heading text is the Add phrase, a non-breaking space, the table-type phrase, then the
        ' table caption, with nothing between the last two.
        __w.Write(Language.Phrase("Add"))
        __w.Write("&nbsp;")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(Company.TableCaption)
        __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
        ' ReturnUrl is written into the href as it comes from Company.
        __w.Write(Company.ReturnUrl)
        __w.Write(""">")
        __w.Write(Language.Phrase("GoBack"))
        __w.Write("</a></p>" & vbCrLf)
        ' Called between the back link and the field table, so anything these write appears above
        ' the form rows.
        Company_add.ShowPageHeader()
        Company_add.ShowMessage()
        Me.WriteUTF8ResourceString(__w, 25000, 437, True)
        ' Each field block from here on is emitted only when that field's Visible flag is set. A
        ' hidden field produces no row and no input, so nothing with its x_ name is posted.
        If Company.Name_Unused.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Name_Unused""")
            ' The same Company.RowAttributes string is written into every row's tr tag. It is
            ' table-wide, not per field.
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.Name_Unused.FldCaption)
            ' FieldRequiredIndicator follows the caption only on the Name_Unused, CompanyCode,
            ' AgentID, CountryID, CityID, CompanyLogo and CurrencyID rows. The remaining rows show
            ' none.
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.Name_Unused.CellAttributes)
            ' Input names follow the x_<field> pattern, which are the names the validation script
            ' looks up when infix is empty. The browser limits this box to 100 characters.
            __w.Write("><span id=""el_Name_Unused"">" & vbCrLf & "<input type=""text"" name=""x_Name_Unused"" id=""x_Name_Unused"" size=""30"" maxlength=""100"" value=""")
            ' EditValue goes between the quotes of the value attribute. EditAttributes is written
            ' right after the closing quote, so it must begin with a space or be empty.
            __w.Write(Company.Name_Unused.EditValue)
            __w.Write("""")
            __w.Write(Company.Name_Unused.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            ' CustomMsg is written after the closing span but still inside the cell, so it shows
            ' beside the input.
            __w.Write(Company.Name_Unused.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.CompanyCode.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_CompanyCode""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.CompanyCode.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.CompanyCode.CellAttributes)
            ' maxlength 5 limits the code typed in the browser to five characters. Longer values
            ' can only arrive by bypassing the form.
            __w.Write("><span id=""el_CompanyCode"">" & vbCrLf & "<input type=""text"" name=""x_CompanyCode"" id=""x_CompanyCode"" size=""30"" maxlength=""5"" value=""")
            __w.Write(Company.CompanyCode.EditValue)
            __w.Write("""")
            __w.Write(Company.CompanyCode.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company.CompanyCode.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Used only by the detail-grid block after the field table closes.
        Dim sDetailQry As String
        If Company.AgentID.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_AgentID""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.AgentID.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.AgentID.CellAttributes)
            __w.Write("><span id=""el_AgentID"">" & vbCrLf)
            ' Set before EditAttributes is written, so the handler ends up in the select tag.
            ' Choosing an agent asks ew_UpdateOpt to refresh x_CountryID from x_AgentID, which is
            ' the first link of the agent, country and city chain.
            Company.AgentID.EditAttrs("onchange") = "ew_UpdateOpt('x_CountryID','x_AgentID',true);"
            __w.Write(vbCrLf & "<select id=""x_AgentID"" name=""x_AgentID""")
            __w.Write(Company.AgentID.EditAttributes)
            __w.Write(">" & vbCrLf)
            emptywrk = True
            ' Options are written only when EditValue is an ArrayList. Otherwise the select is
            ' emitted with no options at all.
            If ew_IsArrayList(Company.AgentID.EditValue) Then
                alwrk = Company.AgentID.EditValue
                For rowcntwrk As Integer = 0 To alwrk.Count - 1
                    odwrk = alwrk(rowcntwrk)
                    ' Each row holds the option value at index 0 and the display text at index 1.
                    ' A row is marked selected when its value matches CurrentValue under
                    ' ew_SameStr. For example, with CurrentValue 7, only the row whose index 0 is
                    ' 7 gets selected="selected".
                    If ew_SameStr(odwrk(0), Company.AgentID.CurrentValue) Then
                        selwrk = " selected=""selected"""
                        emptywrk = False
                    Else
                        selwrk = ""
                    End If
                    __w.Write(vbCrLf & "<option value=""")
                    ' The option value is passed through ew_HtmlEncode because it sits inside a
                    ' quoted attribute.
                    __w.Write(ew_HtmlEncode(odwrk(0)))
                    __w.Write("""")
                    __w.Write(selwrk)
                    __w.Write(">" & vbCrLf)
                    ' Display text from index 1 goes between the option tags, wrapped in line
                    ' breaks.
                    __w.Write(odwrk(1))
                    __w.Write(vbCrLf & "</option>" & vbCrLf)
                Next
            End If
            __w.Write(vbCrLf & "</select>" & vbCrLf)
            ' Lookup query for the agent list. It selects the key, one display column and three
            ' empty columns aliased Disp2Fld to Disp4Fld, giving five columns in all.
            sSqlWrk = "SELECT [AgentID], [AgentName_Unused], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld] FROM [dbo].[Agents]"
            ' Empty, so the If below adds no WHERE and the agent query reads every row of Agents.
            sWhereWrk = ""
            If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
            ' The query text is passed with the key string to cTEA.Encrypt and replaced by the
            ' result. That result, not the plain SQL, is what goes into the hidden s_x_AgentID
            ' field.
            sSqlWrk = cTEA.Encrypt(sSqlWrk, "YOUR_ENCRYPTION_KEY")
            __w.Write(vbCrLf & "<input type=""hidden"" name=""s_x_AgentID"" id=""s_x_AgentID"" value=""")
            __w.Write(sSqlWrk)
            ' lft_x_AgentID is written with an empty value, whereas the country and city lists
            ' write "1" in their lft_ fields.
            __w.Write(""">" & vbCrLf & "<input type=""hidden"" name=""lft_x_AgentID"" id=""lft_x_AgentID"" value="""">" & vbCrLf & "</span>")
            __w.Write(Company.AgentID.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.CountryID.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_CountryID""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.CountryID.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.CountryID.CellAttributes)
            __w.Write("><span id=""el_CountryID"">" & vbCrLf)
            ' Choosing a country asks ew_UpdateOpt to refresh x_CityID from x_CountryID, the
            ' second link of the chain.
            Company.CountryID.EditAttrs("onchange") = "ew_UpdateOpt('x_CityID','x_CountryID',true);"
            __w.Write(vbCrLf & "<select id=""x_CountryID"" name=""x_CountryID""")
            __w.Write(Company.CountryID.EditAttributes)
            __w.Write(">" & vbCrLf)
            emptywrk = True
            ' Same option-building loop as the agent list. The selected row is the one whose index
            ' 0 matches CountryID.CurrentValue.
            If ew_IsArrayList(Company.CountryID.EditValue) Then
                alwrk = Company.CountryID.EditValue
                For rowcntwrk As Integer = 0 To alwrk.Count - 1
                    odwrk = alwrk(rowcntwrk)
                    If ew_SameStr(odwrk(0), Company.CountryID.CurrentValue) Then
                        selwrk = " selected=""selected"""
                        emptywrk = False
                    Else
                        selwrk = ""
                    End If
                    __w.Write(vbCrLf & "<option value=""")
                    __w.Write(ew_HtmlEncode(odwrk(0)))
                    __w.Write("""")
                    __w.Write(selwrk)
                    __w.Write(">" & vbCrLf)
                    __w.Write(odwrk(1))
                    __w.Write(vbCrLf & "</option>" & vbCrLf)
                Next
            End If
            __w.Write(vbCrLf & "</select>" & vbCrLf)
            ' Lists countries through the Agents rows that reference them, by joining on
            ' CountryID, in the same five-column shape as the agent query.
            sSqlWrk = "SELECT dbo.Country.CountryID, dbo.Country.Name_Unused, '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld] FROM dbo.Country INNER JOIN dbo.Agents ON dbo.Agents.CountryID = dbo.Country.CountryID"
            ' {filter_value} stays in the text as a literal placeholder, not filled in here. It
            ' sits in an IN list on AgentID, matching the parent x_AgentID named in the AgentID
            ' onchange handler.
            sWhereWrk = "dbo.Agents.AgentID IN ({filter_value})"
            If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
            ' Appended after the WHERE because ORDER BY has to follow it. Higher IsActiveWebsite
            ' values come first, then countries are sorted by name.
            sSqlWrk &= " ORDER BY dbo.Country.IsActiveWebsite DESC, dbo.Country.Name_Unused"
            sSqlWrk = cTEA.Encrypt(sSqlWrk, "YOUR_ENCRYPTION_KEY")
            __w.Write(vbCrLf & "<input type=""hidden"" name=""s_x_CountryID"" id=""s_x_CountryID"" value=""")
            __w.Write(sSqlWrk)
            ' The query written into s_x_CountryID is the encrypted text, not the SQL built above.
            __w.Write(""">" & vbCrLf & "<input type=""hidden"" name=""lft_x_CountryID"" id=""lft_x_CountryID"" value=""1"">" & vbCrLf & "</span>")
            __w.Write(Company.CountryID.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.CityID.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_CityID""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.CityID.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.CityID.CellAttributes)
            ' The city select gets no onchange here, so it ends the chain.
            __w.Write("><span id=""el_CityID"">" & vbCrLf & "<select id=""x_CityID"" name=""x_CityID""")
            __w.Write(Company.CityID.EditAttributes)
            __w.Write(">" & vbCrLf)
            emptywrk = True
            If ew_IsArrayList(Company.CityID.EditValue) Then
                alwrk = Company.CityID.EditValue
                For rowcntwrk As Integer = 0 To alwrk.Count - 1
                    odwrk = alwrk(rowcntwrk)
                    If ew_SameStr(odwrk(0), Company.CityID.CurrentValue) Then
                        selwrk = " selected=""selected"""
                        emptywrk = False
                    Else
                        selwrk = ""
                    End If
                    __w.Write(vbCrLf & "<option value=""")
                    __w.Write(ew_HtmlEncode(odwrk(0)))
                    __w.Write("""")
                    __w.Write(selwrk)
                    __w.Write(">" & vbCrLf)
                    __w.Write(odwrk(1))
                    __w.Write(vbCrLf & "</option>" & vbCrLf)
                Next
            End If
            __w.Write(vbCrLf & "</select>" & vbCrLf)
            sSqlWrk = "SELECT [CityID], [Name_Unused], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld] FROM [dbo].[City]"
            ' Same placeholder pattern, keyed on CountryID, so the city list follows the
            ' x_CountryID selection.
            sWhereWrk = "[CountryID] IN ({filter_value})"
            If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
            ' Appended after the WHERE so cities come out in ascending name order.
            sSqlWrk &= " ORDER BY [Name_Unused] Asc"
            sSqlWrk = cTEA.Encrypt(sSqlWrk, "YOUR_ENCRYPTION_KEY")
            __w.Write(vbCrLf & "<input type=""hidden"" name=""s_x_CityID"" id=""s_x_CityID"" value=""")
            __w.Write(sSqlWrk)
            __w.Write(""">" & vbCrLf & "<input type=""hidden"" name=""lft_x_CityID"" id=""lft_x_CityID"" value=""1"">" & vbCrLf & "</span>")
            __w.Write(Company.CityID.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' The logo row is marked required, but its markup depends on whether a stored upload value
        ' exists.
        If Company.CompanyLogo.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_CompanyLogo""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.CompanyLogo.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.CompanyLogo.CellAttributes)
            ' Two divs follow. old_x_CompanyLogo shows the stored logo. new_x_CompanyLogo holds
            ' the keep, remove and replace choice and the file input.
            __w.Write("><span id=""el_CompanyLogo"">" & vbCrLf & "<div id=""old_x_CompanyLogo"">" & vbCrLf)
            ' When LinkAttributes is present, the stored logo's EditValue is wrapped in a link.
            ' Otherwise it is written bare. In both branches nothing is shown when Upload.DbValue
            ' is DBNull.
            If ew_NotEmpty(Company.CompanyLogo.LinkAttributes) Then
                If Not IsDBNull(Company.CompanyLogo.Upload.DbValue) Then
                    __w.Write(vbCrLf & "<a")
                    __w.Write(Company.CompanyLogo.LinkAttributes)
                    __w.Write(">")
                    __w.Write(Company.CompanyLogo.EditValue)
                    __w.Write("</a>" & vbCrLf)
                End If
            Else
                If Not IsDBNull(Company.CompanyLogo.Upload.DbValue) Then
                    __w.Write(Company.CompanyLogo.EditValue)
                    __w.Write(vbCrLf)
                End If
            End If
            __w.Write(vbCrLf & "</div>" & vbCrLf & "<div id=""new_x_CompanyLogo"">" & vbCrLf)
            ' When a stored value exists, three radios share the name a_CompanyLogo: value 1 is
            ' Keep and checked, value 2 is Remove and disabled so it cannot be picked, and value 3
            ' is Replace. With no stored value, only a hidden a_CompanyLogo of 3 is posted.
            If Not IsDBNull(Company.CompanyLogo.Upload.DbValue) Then
                __w.Write(vbCrLf & "<label><input type=""radio"" name=""a_CompanyLogo"" id=""a_CompanyLogo"" value=""1"" checked=""checked"">")
                __w.Write(Language.Phrase("Keep"))
                __w.Write("</label>&nbsp;" & vbCrLf & "<label><input type=""radio"" name=""a_CompanyLogo"" id=""a_CompanyLogo"" value=""2"" disabled=""disabled"">")
                __w.Write(Language.Phrase("Remove"))
                __w.Write("</label>&nbsp;" & vbCrLf & "<label><input type=""radio"" name=""a_CompanyLogo"" id=""a_CompanyLogo"" value=""3"">")
                __w.Write(Language.Phrase("Replace"))
                __w.Write("</label><br />" & vbCrLf)
            Else
                __w.Write(vbCrLf & "<input type=""hidden"" name=""a_CompanyLogo"" id=""a_CompanyLogo"" value=""3"">" & vbCrLf)
            End If
            ' Picking a file checks a_CompanyLogo[2], which is the third radio, value 3 (Replace).
            ' The if guard skips this when only the single hidden field exists and there is
            ' nothing at that index.
            Company.CompanyLogo.EditAttrs("onchange") = "if (this.form.a_CompanyLogo[2]) this.form.a_CompanyLogo[2].checked=true;"
            __w.Write(vbCrLf & "<input type=""file"" name=""x_CompanyLogo"" id=""x_CompanyLogo"" size=""30""")
            __w.Write(Company.CompanyLogo.EditAttributes)
            __w.Write(">" & vbCrLf & "</div>" & vbCrLf & "</span>")
            __w.Write(Company.CompanyLogo.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' The rows from WebSite onward carry no required indicator and have no checks in the shown
        ' script literals.
        If Company.WebSite.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_WebSite""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.WebSite.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.WebSite.CellAttributes)
            __w.Write("><span id=""el_WebSite"">" & vbCrLf & "<input type=""text"" name=""x_WebSite"" id=""x_WebSite"" size=""30"" maxlength=""100"" value=""")
            __w.Write(Company.WebSite.EditValue)
            __w.Write("""")
            __w.Write(Company.WebSite.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company.WebSite.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.zEmail.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_zEmail""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.zEmail.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.zEmail.CellAttributes)
            __w.Write("><span id=""el_zEmail"">" & vbCrLf & "<input type=""text"" name=""x_zEmail"" id=""x_zEmail"" size=""30"" maxlength=""50"" value=""")
            __w.Write(Company.zEmail.EditValue)
            __w.Write("""")
            __w.Write(Company.zEmail.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company.zEmail.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.SenderEmail.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_SenderEmail""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.SenderEmail.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.SenderEmail.CellAttributes)
            __w.Write("><span id=""el_SenderEmail"">" & vbCrLf & "<input type=""text"" name=""x_SenderEmail"" id=""x_SenderEmail"" size=""30"" maxlength=""50"" value=""")
            __w.Write(Company.SenderEmail.EditValue)
            __w.Write("""")
            __w.Write(Company.SenderEmail.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company.SenderEmail.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.SenderName.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_SenderName""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.SenderName.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.SenderName.CellAttributes)
            __w.Write("><span id=""el_SenderName"">" & vbCrLf & "<input type=""text"" name=""x_SenderName"" id=""x_SenderName"" size=""30"" maxlength=""50"" value=""")
            __w.Write(Company.SenderName.EditValue)
            __w.Write("""")
            __w.Write(Company.SenderName.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company.SenderName.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' BCC is a single-line box, but it allows up to 500 characters.
        If Company.BCC.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_BCC""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.BCC.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.BCC.CellAttributes)
            __w.Write("><span id=""el_BCC"">" & vbCrLf & "<input type=""text"" name=""x_BCC"" id=""x_BCC"" size=""30"" maxlength=""500"" value=""")
            __w.Write(Company.BCC.EditValue)
            __w.Write("""")
            __w.Write(Company.BCC.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company.BCC.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.HotLine.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_HotLine""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.HotLine.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.HotLine.CellAttributes)
            __w.Write("><span id=""el_HotLine"">" & vbCrLf & "<input type=""text"" name=""x_HotLine"" id=""x_HotLine"" size=""30"" maxlength=""50"" value=""")
            __w.Write(Company.HotLine.EditValue)
            __w.Write("""")
            __w.Write(Company.HotLine.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company.HotLine.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Phone and Fax allow 150 characters each, more than the other contact fields.
        If Company.Phone.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Phone""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.Phone.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.Phone.CellAttributes)
            __w.Write("><span id=""el_Phone"">" & vbCrLf & "<input type=""text"" name=""x_Phone"" id=""x_Phone"" size=""30"" maxlength=""150"" value=""")
            __w.Write(Company.Phone.EditValue)
            __w.Write("""")
            __w.Write(Company.Phone.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company.Phone.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.Fax.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Fax""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.Fax.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.Fax.CellAttributes)
            __w.Write("><span id=""el_Fax"">" & vbCrLf & "<input type=""text"" name=""x_Fax"" id=""x_Fax"" size=""30"" maxlength=""150"" value=""")
            __w.Write(Company.Fax.EditValue)
            __w.Write("""")
            __w.Write(Company.Fax.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company.Fax.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.GoogleMap.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_GoogleMap""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.GoogleMap.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.GoogleMap.CellAttributes)
            ' Multi-line fields use a textarea, with EditValue as the element content rather than
            ' a value attribute.
            __w.Write("><span id=""el_GoogleMap"">" & vbCrLf & "<textarea name=""x_GoogleMap"" id=""x_GoogleMap"" cols=""35"" rows=""4""")
            __w.Write(Company.GoogleMap.EditAttributes)
            __w.Write(">")
            __w.Write(Company.GoogleMap.EditValue)
            __w.Write("</textarea>" & vbCrLf & "</span>")
            __w.Write(Company.GoogleMap.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.Address.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Address""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.Address.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.Address.CellAttributes)
            __w.Write("><span id=""el_Address"">" & vbCrLf & "<textarea name=""x_Address"" id=""x_Address"" cols=""35"" rows=""4""")
            __w.Write(Company.Address.EditAttributes)
            __w.Write(">")
            __w.Write(Company.Address.EditValue)
            __w.Write("</textarea>" & vbCrLf & "</span>")
            __w.Write(Company.Address.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.BestOffers_OfferActivation.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_BestOffers_OfferActivation""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.BestOffers_OfferActivation.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.BestOffers_OfferActivation.CellAttributes)
            __w.Write("><span id=""el_BestOffers_OfferActivation"">" & vbCrLf)
            ' A checkbox is checked only when CurrentValue matches "1" under ew_SameStr, so any
            ' other value, including empty, leaves it unchecked. It posts "1" when checked and, by
            ' HTML form rules, nothing at all when unchecked.
            If ew_SameStr(Company.BestOffers_OfferActivation.CurrentValue, "1") Then
                selwrk = " checked=""checked"""
            Else
                selwrk = ""
            End If
            __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_BestOffers_OfferActivation"" id=""x_BestOffers_OfferActivation"" value=""1""")
            __w.Write(selwrk)
            __w.Write(Company.BestOffers_OfferActivation.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company.BestOffers_OfferActivation.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.UmrahPrice_OfferActivation.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_UmrahPrice_OfferActivation""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.UmrahPrice_OfferActivation.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.UmrahPrice_OfferActivation.CellAttributes)
            __w.Write("><span id=""el_UmrahPrice_OfferActivation"">" & vbCrLf)
            If ew_SameStr(Company.UmrahPrice_OfferActivation.CurrentValue, "1") Then
                selwrk = " checked=""checked"""
            Else
                selwrk = ""
            End If
            __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_UmrahPrice_OfferActivation"" id=""x_UmrahPrice_OfferActivation"" value=""1""")
            __w.Write(selwrk)
            __w.Write(Company.UmrahPrice_OfferActivation.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company.UmrahPrice_OfferActivation.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.GoogleAnalytics.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_GoogleAnalytics""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.GoogleAnalytics.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.GoogleAnalytics.CellAttributes)
            __w.Write("><span id=""el_GoogleAnalytics"">" & vbCrLf & "<textarea name=""x_GoogleAnalytics"" id=""x_GoogleAnalytics"" cols=""35"" rows=""4""")
            __w.Write(Company.GoogleAnalytics.EditAttributes)
            __w.Write(">")
            __w.Write(Company.GoogleAnalytics.EditValue)
            __w.Write("</textarea>" & vbCrLf & "</span>")
            __w.Write(Company.GoogleAnalytics.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.BrawserTitle.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_BrawserTitle""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.BrawserTitle.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.BrawserTitle.CellAttributes)
            ' A wider box (size 80) with a 200-character limit, unlike the size-30 inputs above.
            __w.Write("><span id=""el_BrawserTitle"">" & vbCrLf & "<input type=""text"" name=""x_BrawserTitle"" id=""x_BrawserTitle"" size=""80"" maxlength=""200"" value=""")
            __w.Write(Company.BrawserTitle.EditValue)
            __w.Write("""")
            __w.Write(Company.BrawserTitle.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company.BrawserTitle.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.MetaKeyword.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_MetaKeyword""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.MetaKeyword.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.MetaKeyword.CellAttributes)
            ' The meta keyword box allows 500 characters, while the description below is a
            ' textarea with no length limit written.
            __w.Write("><span id=""el_MetaKeyword"">" & vbCrLf & "<input type=""text"" name=""x_MetaKeyword"" id=""x_MetaKeyword"" size=""80"" maxlength=""500"" value=""")
            __w.Write(Company.MetaKeyword.EditValue)
            __w.Write("""")
            __w.Write(Company.MetaKeyword.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company.MetaKeyword.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.MetaDescription.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_MetaDescription""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.MetaDescription.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.MetaDescription.CellAttributes)
            __w.Write("><span id=""el_MetaDescription"">" & vbCrLf & "<textarea name=""x_MetaDescription"" id=""x_MetaDescription"" cols=""35"" rows=""4""")
            __w.Write(Company.MetaDescription.EditAttributes)
            __w.Write(">")
            __w.Write(Company.MetaDescription.EditValue)
            __w.Write("</textarea>" & vbCrLf & "</span>")
            __w.Write(Company.MetaDescription.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Same checkbox pattern as the offer-activation fields: checked only for a current value
        ' of "1".
        If Company.Show_The_Travel_System_Website.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Show_The_Travel_System_Website""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.Show_The_Travel_System_Website.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.Show_The_Travel_System_Website.CellAttributes)
            __w.Write("><span id=""el_Show_The_Travel_System_Website"">" & vbCrLf)
            If ew_SameStr(Company.Show_The_Travel_System_Website.CurrentValue, "1") Then
                selwrk = " checked=""checked"""
            Else
                selwrk = ""
            End If
            __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_Show_The_Travel_System_Website"" id=""x_Show_The_Travel_System_Website"" value=""1""")
            __w.Write(selwrk)
            __w.Write(Company.Show_The_Travel_System_Website.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company.Show_The_Travel_System_Website.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.Special_The_Travel_System_Website.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Special_The_Travel_System_Website""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.Special_The_Travel_System_Website.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.Special_The_Travel_System_Website.CellAttributes)
            __w.Write("><span id=""el_Special_The_Travel_System_Website"">" & vbCrLf)
            If ew_SameStr(Company.Special_The_Travel_System_Website.CurrentValue, "1") Then
                selwrk = " checked=""checked"""
            Else
                selwrk = ""
            End If
            __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_Special_The_Travel_System_Website"" id=""x_Special_The_Travel_System_Website"" value=""1""")
            __w.Write(selwrk)
            __w.Write(Company.Special_The_Travel_System_Website.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(Company.Special_The_Travel_System_Website.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If Company.CurrencyID.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_CurrencyID""")
            __w.Write(Company.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(Company.CurrencyID.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Company.CurrencyID.CellAttributes)
            ' CurrencyID is a select like the lookups above, but it gets no onchange and no hidden
            ' query fields. Its options therefore come only from the server-side EditValue.
            __w.Write("><span id=""el_CurrencyID"">" & vbCrLf & "<select id=""x_CurrencyID"" name=""x_CurrencyID""")
            __w.Write(Company.CurrencyID.EditAttributes)
            __w.Write(">" & vbCrLf)
            emptywrk = True
            If ew_IsArrayList(Company.CurrencyID.EditValue) Then
                alwrk = Company.CurrencyID.EditValue
                For rowcntwrk As Integer = 0 To alwrk.Count - 1
                    odwrk = alwrk(rowcntwrk)
                    If ew_SameStr(odwrk(0), Company.CurrencyID.CurrentValue) Then
                        selwrk = " selected=""selected"""
                        emptywrk = False
                    Else
                        selwrk = ""
                    End If
                    __w.Write(vbCrLf & "<option value=""")
                    __w.Write(ew_HtmlEncode(odwrk(0)))
                    __w.Write("""")
                    __w.Write(selwrk)
                    __w.Write(">" & vbCrLf)
                    __w.Write(odwrk(1))
                    __w.Write(vbCrLf & "</option>" & vbCrLf)
                Next
            End If
            ' The span closes right after the select, since there are no hidden lookup fields to
            ' write inside it.
            __w.Write(vbCrLf & "</select>" & vbCrLf & "</span>")
            __w.Write(Company.CurrencyID.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Closes the field table and the wrapping div and tables opened in the resource markup.
        ' The form itself stays open so the detail grid and the button post with it.
        __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf)
        ' The detail grid appears only when the current detail table is CompanyDictionary and
        ' DetailAdd is true. Both conditions must hold.
        If Company.CurrentDetailTable = "CompanyDictionary" AndAlso CompanyDictionary.DetailAdd Then
            __w.Write(vbCrLf & "<br />" & vbCrLf)
            ' The query string starts from DetailParms, then adds the URL-encoded CompanyID and
            ' the master's event state. For example, with CompanyID 12 and EventCancelled True it
            ' ends "&CompanyID=12&mastereventcancelled=1"; with EventCancelled False the last
            ' value is 0.
            sDetailQry = CompanyDictionary.DetailParms
            sDetailQry = sDetailQry & "&CompanyID=" & ew_UrlEncode(CompanyDictionary.CompanyID.CurrentValue)
            sDetailQry = sDetailQry & ("&mastereventcancelled=" & IIf(Company.EventCancelled, "1", "0"))
            ' Server.Execute runs CompanyDictionarygrid.aspx within this same request, with the
            ' query string built above.
            Me.Server.Execute("CompanyDictionarygrid.aspx?" & sDetailQry)
            __w.Write(vbCrLf & "<br />" & vbCrLf)
        End If
        ' The submit button is named btnAction. Its caption is the AddBtn phrase passed through
        ' ew_BtnCaption.
        __w.Write(vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
        __w.Write(ew_BtnCaption(Language.Phrase("AddBtn")))
        ' Closes the form, then calls ew_UpdateOpts with three [target, parent, false] entries:
        ' country from agent, city from country, and agent from itself. These are the same pairs
        ' the onchange handlers pass with true.
        __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "ew_UpdateOpts([['x_CountryID','x_AgentID',false],['x_CityID','x_CountryID',false],['x_AgentID','x_AgentID',false]]);" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        ' Called after the form and the option script, so footer output comes after them.
        Company_add.ShowPageFooter()
        ' A startup script block that contains only comments.
        __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As Companyadd)
        ' 65001 is the UTF-8 code page, which matches the UTF-8 resource writes in
        ' __RenderContent.
        __ctrl.CodePage = 65001
        ' A relative path, resolved against the page's Admin folder, so it names the
        ' masterpage.master listed among the dependencies.
        __ctrl.MasterPageFile = "masterpage.master"
        ' Culture is initialized before the content template is registered.
        Me.InitializeCulture()
        ' Registers the template for the "Content" placeholder. When the template is instantiated,
        ' the builder calls __BuildControlContent, which installs the render delegate.
        Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContent)))
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        ' A single literal line break is the only parsed child added directly to the page.
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        ' Base initialization runs first, then the resource pointer is set, then the tree is
        ' built. That way the pointer is in place before any WriteUTF8ResourceString can run.
        MyBase.FrameworkInitialize()
        ' Points at offset 0 of the shared resource loaded in the constructor, so the offsets used
        ' in __RenderContent count from its start.
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
        ' The shared dependency object is added to each instance after the tree is built.
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' A fixed value for this page type. It is the same for every instance.
        Return 627464975
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Passes request handling unchanged to the base page.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
