' Renders an administration list page for user-type records inside a master page. Shared fields
' cache the page's string resource and its list of file dependencies the first time any instance
' is constructed, and FrameworkInitialize hands both to each new instance before building the
' control tree. The control tree puts a single content template in the master page, and that
' template's render delegate writes the whole grid as raw markup to the HtmlTextWriter. While
' rendering, the UserType_list object supplies the recordset, paging counters, pager and list
' options, and UserType supplies field metadata, export mode and the current action. The render
' method loads the recordset, fixes the start and stop positions, writes an upper pager panel, the
' header and the data rows, closes the recordset, and then writes a matching lower pager panel
' when there are records.
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI

Namespace ASP

    ''' <summary>
    ''' Extends Global.UserTypelist with the page's markup and rendering. None of the members the
    ''' render method reads, such as UserType, UserType_list, Language, Security and the EW_
    ''' helpers, are declared in this class.
    ''' </summary>
    <CompilerGlobalScope()>
    Public Class UserTypelist
        Inherits Global.UserTypelist

        ''' <summary>
        ''' Shared flag guarding one-time setup in the constructor. It is set only after the
        ''' resource and the dependencies are both stored, so later instances reuse those cached
        ''' values and skip the setup.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Raw string resource read on first construction. FrameworkInitialize passes it to
        ''' SetStringResourcePointer so the WriteUTF8ResourceString calls in the render method can
        ''' copy static blocks of markup out of it.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped form of the six virtual paths this page depends on. It is built once and added
        ''' to every instance in FrameworkInitialize, so each request registers the same set of
        ''' dependencies.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' Set on every construction, outside the one-time block, because the path belongs to
            ' each instance rather than to the shared state.
            Me.AppRelativeVirtualPath = "~/Admin/UserTypelist.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' New String(5) creates six slots, indexes 0 through 5. They are filled below with
                ' the page itself, its menu user control and its master page (each with its code
                ' file), and the page's own code file.
                Dim dependencies As String() = New String(5) {}
                dependencies(0) = "~/Admin/UserTypelist.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/UserTypelist.aspx.vb"
                ' Wrapped once here and stored in the shared field, so later requests do not
                ' rebuild the dependency list.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' Set last so a failure in either step above leaves the flag false, and the next
                ' construction tries the setup again.
                __initialized = True
            End If
            ' Applied per instance, outside the one-time block, because ScriptTimeout acts on the
            ' current request's server utility rather than on shared state.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Installs __RenderContent as the render delegate of the content control, so at render
        ''' time that control writes its output by calling that method instead of rendering parsed
        ''' child controls.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As Control)
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
        End Sub

        ''' <summary>
        ''' Writes the whole content area in a fixed order: scripts, title, upper pager, form and
        ''' grid, lower pager, footer and startup script. The recordset is opened near the start and
        ''' closed before the lower panel, so every step that reads rows must stay between those two
        ''' points.
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            __w.Write(vbCrLf)
            ' An empty Export means the normal interactive view. Only then are the resource script
            ' blocks and the validation flag written, so exported output carries no client script.
            If EW_EMPTY(UserType.Export) Then
                Me.WriteUTF8ResourceString(__w, 19087, 523, True)
                ' Turns on client-side validation for the page's client object; it sits between
                ' two static resource blocks that frame it.
                __w.Write(vbCrLf & "UserType_list.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
                Me.WriteUTF8ResourceString(__w, 19610, 420, True)
            End If
            If Not EW_EMPTY(UserType.Export) AndAlso UserType.Export = "print" Then
            End If

            ' Load recordset
            UserType_list.Recordset = UserType_list.LoadRecordset()

            ' Set up start record position
            UserType_list.StartRec = 1

            ' Set the last record to display
            If UserType_list.DisplayRecs <= 0 Then
                ' A DisplayRecs of zero or less means show everything on one page. For example,
                ' with TotalRecs 37 and DisplayRecs 0, DisplayRecs becomes 37 and all 37 rows fall
                ' on the first page.
                UserType_list.DisplayRecs = UserType_list.TotalRecs
            End If
            ' When exporting all records, SetUpStartRec is skipped, so StartRec stays at 1 and the
            ' export begins with the first record. In every other case, SetUpStartRec may move
            ' StartRec to the requested page.
            If Not (UserType.ExportAll AndAlso EW_NOT_EMPTY(UserType.Export)) Then
                UserType_list.SetUpStartRec() ' Set up start record position
            End If
            ' Title paragraph: a localized prefix phrase, then the table caption, then the export
            ' options, all on one unwrapped line.
            __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"" style=""white-space: nowrap;"">")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(UserType.TableCaption)
            __w.Write(vbCrLf & "&nbsp;&nbsp;")
            UserType_list.ExportOptions.Render("body")
            __w.Write(vbCrLf & "</p>" & vbCrLf)
            UserType_list.ShowPageHeader()
            UserType_list.ShowMessage()
            ' Opens the outer grid table. It stays open through the upper panel, the form and the
            ' lower panel, and is closed near the end of this method.
            __w.Write(vbCrLf & "<br />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf)
            If EW_EMPTY(UserType.Export) Then
                __w.Write(vbCrLf & "<div class=""ewGridUpperPanel"">" & vbCrLf)
                ' The pager form is left out while grid add or grid edit is active, so paging
                ' cannot move away from rows being entered. The Add link below is still written in
                ' those modes.
                If UserType.CurrentAction <> "gridadd" AndAlso UserType.CurrentAction <> "gridedit" Then
                    __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                    ' The pager is created lazily from StartRec, DisplayRecs and TotalRecs. The
                    ' lower panel checks the same field, so both panels show the same pager object
                    ' and agree on page numbers.
                    If UserType_list.Pager Is Nothing Then ' Create pager if not exists
                        UserType_list.Pager = New cPrevNextPager(UserType_list.StartRec, UserType_list.DisplayRecs, UserType_list.TotalRecs)
                    End If
                    ' With records, the panel shows page buttons and record counts. Otherwise it
                    ' shows one of three messages depending on permission and the search state.
                    If UserType_list.Pager.RecordCount > 0 Then
                        __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Page"))
                        __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                        ' Each of the four buttons is either a link or a disabled image. The
                        ' link's href is PageUrl followed by "start=" and that button's start
                        ' record; for example, a Start of 21 gives an href ending in start=21.
                        If UserType_list.Pager.FirstButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(UserType_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(UserType_list.Pager.FirstButton.Start)
                            __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                        If UserType_list.Pager.PrevButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(UserType_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(UserType_list.Pager.PrevButton.Start)
                            __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        ' Text box holding the current page number. It has no handler of its own
                        ' and is sent with the pager form, which has no method attribute and so
                        ' submits with the browser's default GET.
                        __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                        __w.Write("pageno")
                        __w.Write(""" id=""")
                        __w.Write("pageno")
                        __w.Write(""" value=""")
                        __w.Write(UserType_list.Pager.CurrentPage)
                        __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                        If UserType_list.Pager.NextButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(UserType_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(UserType_list.Pager.NextButton.Start)
                            __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                        If UserType_list.Pager.LastButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(UserType_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(UserType_list.Pager.LastButton.Start)
                            __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerLast"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerLast"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        ' After the buttons, the panel writes "Of" and the page count, then the
                        ' range FromIndex to ToIndex and the total RecordCount, all taken from the
                        ' pager.
                        __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        __w.Write(UserType_list.Pager.PageCount)
                        __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Record"))
                        __w.Write("&nbsp;")
                        __w.Write(UserType_list.Pager.FromIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("To"))
                        __w.Write("&nbsp;")
                        __w.Write(UserType_list.Pager.ToIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        __w.Write(UserType_list.Pager.RecordCount)
                        __w.Write("</span>" & vbCrLf)
                    Else
                        ' No records to page through. Without list permission, the panel shows a
                        ' no-permission message. With permission, it chooses between a search
                        ' prompt and a no-records message.
                        If Security.CanList Then
                            ' Only this exact SearchWhere string produces the prompt to enter
                            ' search criteria; any other value, including an empty one, shows the
                            ' no-records message.
                            If UserType_list.SearchWhere = "0=101" Then
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("EnterSearchCriteria"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("NoRecord"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            End If
                        Else
                            __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("NoPermission"))
                            __w.Write("</span>" & vbCrLf & vbTab)
                        End If
                    End If
                    __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    ' The records-per-page selector appears only when there are records. Changing
                    ' it submits the pager form with RecPerPage and the hidden t field set to
                    ' UserType.
                    If UserType_list.TotalRecs > 0 Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                        __w.Write(Language.Phrase("RecordsPerPage"))
                        __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""UserType"" />" & vbCrLf & "<select name=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" id=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                        ' An option is marked selected only when DisplayRecs matches it exactly. A
                        ' value of 37, or the show-all value set earlier, marks none, so the
                        ' browser shows the first option, 20.
                        If UserType_list.DisplayRecs = 20 Then
                            __w.Write(" selected=""selected""")
                        End If
                        __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                        If UserType_list.DisplayRecs = 50 Then
                            __w.Write(" selected=""selected""")
                        End If
                        __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                        If UserType_list.DisplayRecs = 100 Then
                            __w.Write(" selected=""selected""")
                        End If
                        __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                End If
                ' The Add link is shown only when Security.CanAdd is true, and it points to
                ' UserType_list.AddUrl.
                __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
                If Security.CanAdd Then
                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(UserType_list.AddUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("AddLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                End If
                __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
            End If
            ' The main form posts back to the page. Its hidden t field names the table, and the
            ' middle panel div inside it holds the grid.
            __w.Write(vbCrLf & "<form name=""fUserTypelist"" id=""fUserTypelist"" class=""ewForm"" method=""post"">" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""UserType"" />" & vbCrLf & "<div id=""gmp_UserType"" class=""ewGridMiddlePanel"">" & vbCrLf)
            ' The grid table is written only when there are records. With none, the form holds
            ' just the empty middle panel div.
            If UserType_list.TotalRecs > 0 Then
                __w.Write(vbCrLf & "<table cellspacing=""0"" data-rowhighlightclass=""ewTableHighlightRow"" data-rowselectclass=""ewTableSelectRow"" data-roweditclass=""ewTableEditRow"" class=""ewTable ewTableSeparate"">" & vbCrLf)
                ' Custom inner HTML from UserType goes right after the table tag, ahead of the
                ' header section.
                __w.Write(UserType.TableCustomInnerHtml)
                __w.Write(vbCrLf & "<thead><!-- Table header -->" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf)
                ' RenderListOptions runs before the header is written, so the list option cells
                ' have their state. Left options, then the visible fields, then right options: the
                ' body rows use the same order, so the columns line up.
                UserType_list.RenderListOptions()
                UserType_list.ListOptions.Render("header", "left")
                ' Each of the four field headers follows the same pattern. The column appears only
                ' if the field is Visible. When SortUrl is empty, the header is plain caption
                ' text. Otherwise it is a clickable block that calls ew_Sort with that URL,
                ' showing an up arrow for "ASC", a down arrow for "DESC", and no arrow for any
                ' other value.
                If UserType.UserTypeID.Visible Then
                    If UserType.SortUrl(UserType.UserTypeID) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(UserType.UserTypeID.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(UserType.SortUrl(UserType.UserTypeID))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(UserType.UserTypeID.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If UserType.UserTypeID.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf UserType.UserTypeID.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' The visibility check here must match the one for the body cell below; otherwise
                ' the header and the rows would have different numbers of columns.
                If UserType.UserTypeName.Visible Then
                    If UserType.SortUrl(UserType.UserTypeName) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(UserType.UserTypeName.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(UserType.SortUrl(UserType.UserTypeName))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(UserType.UserTypeName.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If UserType.UserTypeName.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf UserType.UserTypeName.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' This Sort is a field of UserType, and its own Sort property holds the field's
                ' current sort direction.
                If UserType.Sort.Visible Then
                    If UserType.SortUrl(UserType.Sort) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(UserType.Sort.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(UserType.SortUrl(UserType.Sort))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(UserType.Sort.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If UserType.Sort.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf UserType.Sort.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                ' The header for the Show field works like the other three, though its body cell
                ' is a checkbox rather than text.
                If UserType.Show.Visible Then
                    If UserType.SortUrl(UserType.Show) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(UserType.Show.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(UserType.SortUrl(UserType.Show))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(UserType.Show.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If UserType.Show.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf UserType.Show.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                UserType_list.ListOptions.Render("header", "right")
                __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</thead>" & vbCrLf & "<tbody><!-- Table body -->" & vbCrLf)
                ' StopRec is the last record number to render. When exporting everything, it is
                ' TotalRecs. Otherwise it is the end of the current page, capped at the total. For
                ' example, StartRec 21, DisplayRecs 20 and TotalRecs 45 give 45 > 40, so StopRec
                ' is 40; with TotalRecs 35 it is 35.
                If UserType.ExportAll AndAlso EW_NOT_EMPTY(UserType.Export) Then
                    UserType_list.StopRec = UserType_list.TotalRecs
                Else
                    If UserType_list.TotalRecs > UserType_list.StartRec + UserType_list.DisplayRecs - 1 Then
                        UserType_list.StopRec = UserType_list.StartRec + UserType_list.DisplayRecs - 1
                    Else
                        UserType_list.StopRec = UserType_list.TotalRecs
                    End If
                End If
                ' The reader can only move forward, so it is advanced past the first StartRec - 1
                ' rows, and RecCnt goes up once per row actually read. For StartRec 21, that means
                ' 20 reads.
                If UserType_list.Recordset IsNot Nothing AndAlso UserType_list.Recordset.HasRows Then
                    Dim i As Integer
                    For i = 1 To UserType_list.StartRec - 1
                        If UserType_list.Recordset.Read() Then
                            UserType_list.RecCnt += 1
                        End If
                    Next
                Else
                    ' With no rows to read, StopRec 0 is raised to GridAddRowCount when adding and
                    ' deleting rows is not allowed, so the loop below still produces that many
                    ' rows.
                    If Not UserType.AllowAddDeleteRow AndAlso UserType_list.StopRec = 0 Then
                        UserType_list.StopRec = UserType.GridAddRowCount
                    End If
                End If

                ' Initialize aggregate
                UserType.RowType = EW_ROWTYPE_AGGREGATEINIT ' Render aggregate row
                ' Attributes are reset and RowType is set to aggregate-init before RenderRow, so
                ' this call prepares aggregate state rather than rendering a data row. Nothing is
                ' written for it here.
                UserType.ResetAttrs()
                UserType_list.RenderRow()
                ' RowCnt counts only the rows written on this page, so the row anchors are
                ' numbered from 1 on each page.
                UserType_list.RowCnt = 0
                ' Once Read returns false, bEof stays true and no further reads happen. The loop
                ' still counts RecCnt up to StopRec.
                Dim bEof As Boolean = False ' Recordset EOF (for repeated table)
                ' Runs until RecCnt reaches StopRec. For example, after skipping, RecCnt is 20 and
                ' StopRec is 40, so there are 20 passes and RowCnt goes from 1 to 20.
                Do While UserType_list.RecCnt < UserType_list.StopRec
                    ' In grid add mode the reader is never advanced, because those rows are not
                    ' loaded from the recordset.
                    If UserType.CurrentAction <> "gridadd" Then
                        If Not bEof Then
                            bEof = Not UserType_list.Recordset.Read()
                        End If
                    End If
                    UserType_list.RecCnt += 1
                    ' A pass whose RecCnt is still below StartRec writes nothing. After a full
                    ' skip, RecCnt reaches StartRec on the first pass; this check matters only
                    ' when some skip reads returned false.
                    If UserType_list.RecCnt >= UserType_list.StartRec Then
                        UserType_list.RowCnt += 1
                        ' KeyCount takes RowIndex converted to an integer, for use by the row
                        ' rendering that follows.
                        UserType_list.KeyCount = EW_CONVERT_TO_INT(UserType_list.RowIndex)

                        ' Init row class and style
                        UserType.ResetAttrs()
                        UserType.CssClass = ""
                        If UserType.CurrentAction = "gridadd" Then
                        Else
                            ' Field values come from the reader's current row, which the Read call
                            ' above has just positioned. In grid add mode no values are loaded.
                            UserType_list.LoadRowValues(UserType_list.Recordset) ' Load row values
                        End If
                        ' RowType is set to view after the values are loaded and before RenderRow,
                        ' so the fields' view values are built from this row.
                        UserType.RowType = EW_ROWTYPE_VIEW ' Render list row
                        ' New String(2, 1) creates a 3-by-2 array of attribute name and value
                        ' pairs, hooking mouse-over, mouse-out and click handlers onto the row.
                        EW_SETATTR(UserType.RowAttrs, New String(2, 1) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                        UserType_list.RenderRow()
                        ' List options are rendered again for each row, after RenderRow, so their
                        ' cells reflect the row just loaded.
                        UserType_list.RenderListOptions()
                        __w.Write(vbCrLf & vbTab & "<tr")
                        ' RowAttributes writes the attributes collected above, including the three
                        ' handlers, into the opening tr tag.
                        __w.Write(UserType.RowAttributes)
                        __w.Write(">" & vbCrLf)
                        UserType_list.ListOptions.Render("body", "left")
                        If UserType.UserTypeID.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(UserType.UserTypeID.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(UserType.UserTypeID.ViewAttributes)
                            __w.Write(">")
                            __w.Write(UserType.UserTypeID.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "<a name=""")
                            ' The anchor is named from PageObjName, "_row_" and RowCnt; the third
                            ' row on a page gets a name ending in _row_3. It is written only
                            ' inside the UserTypeID cell, so when that column is hidden the rows
                            ' have no anchors.
                            __w.Write(UserType_list.PageObjName & "_row_" & UserType_list.RowCnt)
                            __w.Write(""" id=""")
                            __w.Write(UserType_list.PageObjName & "_row_" & UserType_list.RowCnt)
                            __w.Write("""></a></td>" & vbCrLf & vbTab)
                        End If
                        If UserType.UserTypeName.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(UserType.UserTypeName.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(UserType.UserTypeName.ViewAttributes)
                            __w.Write(">")
                            __w.Write(UserType.UserTypeName.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If UserType.Sort.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(UserType.Sort.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(UserType.Sort.ViewAttributes)
                            __w.Write(">")
                            __w.Write(UserType.Sort.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If UserType.Show.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(UserType.Show.CellAttributes)
                            __w.Write(">" & vbCrLf)
                            ' The checkbox is checked only when the current value converts to the
                            ' string "1". Convert.ToString turns Nothing into an empty string, so
                            ' null and every other value show unchecked. It is disabled, and its
                            ' onclick resets the form, so the display cannot be changed.
                            If Convert.ToString(UserType.Show.CurrentValue) = "1" Then
                                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                                __w.Write(UserType.Show.ListViewValue)
                                __w.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
                            Else
                                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                                __w.Write(UserType.Show.ListViewValue)
                                __w.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
                            End If
                            __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        UserType_list.ListOptions.Render("body", "right")
                        __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf)
                    End If ' End If UserType_list.RecCnt
                Loop
                ' Closes the body and the grid table that were opened only when there are records.
                __w.Write(vbCrLf & "</tbody>" & vbCrLf & "</table>" & vbCrLf)
            End If
            __w.Write(vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf)
            ' The reader is closed and disposed once all rows are written. The lower panel uses
            ' only counts and the pager, so it needs no reader.
            If UserType_list.Recordset IsNot Nothing Then
                UserType_list.Recordset.Close()
                UserType_list.Recordset.Dispose()
            End If
            ' The lower panel has the same conditions and structure as the upper one, but it also
            ' requires records; with none, the upper panel alone shows the message.
            If UserType_list.TotalRecs > 0 Then
                If EW_EMPTY(UserType.Export) Then
                    __w.Write(vbCrLf & "<div class=""ewGridLowerPanel"">" & vbCrLf)
                    If UserType.CurrentAction <> "gridadd" AndAlso UserType.CurrentAction <> "gridedit" Then
                        __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                        ' Under the same conditions the upper panel has normally created the pager
                        ' already, so this usually reuses that object and shows the same page
                        ' numbers.
                        If UserType_list.Pager Is Nothing Then ' Create pager if not exists
                            UserType_list.Pager = New cPrevNextPager(UserType_list.StartRec, UserType_list.DisplayRecs, UserType_list.TotalRecs)
                        End If
                        ' Inside the TotalRecs check, the pager's RecordCount normally has records
                        ' too, so the button layout is the branch expected here.
                        If UserType_list.Pager.RecordCount > 0 Then
                            __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("Page"))
                            __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                            ' Same link-or-disabled-image rule as the upper panel: an enabled
                            ' button's href ends in "start=" and the button's start record.
                            If UserType_list.Pager.FirstButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(UserType_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(UserType_list.Pager.FirstButton.Start)
                                __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerFirst"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerFirst"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                            If UserType_list.Pager.PrevButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(UserType_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(UserType_list.Pager.PrevButton.Start)
                                __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerPrevious"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerPrevious"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            ' A second pageno box. Each pager form submits only its own box.
                            __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                            __w.Write("pageno")
                            __w.Write(""" id=""")
                            __w.Write("pageno")
                            __w.Write(""" value=""")
                            __w.Write(UserType_list.Pager.CurrentPage)
                            __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                            If UserType_list.Pager.NextButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(UserType_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(UserType_list.Pager.NextButton.Start)
                                __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerNext"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerNext"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                            If UserType_list.Pager.LastButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(UserType_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(UserType_list.Pager.LastButton.Start)
                                __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerLast"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerLast"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                            __w.Write(Language.Phrase("Of"))
                            __w.Write("&nbsp;")
                            __w.Write(UserType_list.Pager.PageCount)
                            __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("Record"))
                            __w.Write("&nbsp;")
                            __w.Write(UserType_list.Pager.FromIndex)
                            __w.Write("&nbsp;")
                            __w.Write(Language.Phrase("To"))
                            __w.Write("&nbsp;")
                            __w.Write(UserType_list.Pager.ToIndex)
                            __w.Write("&nbsp;")
                            __w.Write(Language.Phrase("Of"))
                            __w.Write("&nbsp;")
                            __w.Write(UserType_list.Pager.RecordCount)
                            __w.Write("</span>" & vbCrLf)
                        Else
                            ' Message branch kept identical to the upper panel's, so both panels
                            ' always word an empty result the same way.
                            If Security.CanList Then
                                If UserType_list.SearchWhere = "0=101" Then
                                    __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                    __w.Write(Language.Phrase("EnterSearchCriteria"))
                                    __w.Write("</span>" & vbCrLf & vbTab)
                                Else
                                    __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                    __w.Write(Language.Phrase("NoRecord"))
                                    __w.Write("</span>" & vbCrLf & vbTab)
                                End If
                            Else
                                __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                                __w.Write(Language.Phrase("NoPermission"))
                                __w.Write("</span>" & vbCrLf & vbTab)
                            End If
                        End If
                        __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                        ' Always true at this point because of the enclosing check, so the
                        ' selector always appears in the lower panel.
                        If UserType_list.TotalRecs > 0 Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                            __w.Write(Language.Phrase("RecordsPerPage"))
                            __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""UserType"" />" & vbCrLf & "<select name=""")
                            __w.Write("RecPerPage")
                            __w.Write(""" id=""")
                            __w.Write("RecPerPage")
                            __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                            ' The selected option is chosen the same way as above: it must match
                            ' DisplayRecs exactly.
                            If UserType_list.DisplayRecs = 20 Then
                                __w.Write(" selected=""selected""")
                            End If
                            __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                            If UserType_list.DisplayRecs = 50 Then
                                __w.Write(" selected=""selected""")
                            End If
                            __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                            If UserType_list.DisplayRecs = 100 Then
                                __w.Write(" selected=""selected""")
                            End If
                            __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                        End If
                        __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
                    ' The lower Add link uses the same permission check and URL as the upper one.
                    If Security.CanAdd Then
                        __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                        __w.Write(UserType_list.AddUrl)
                        __w.Write(""">")
                        __w.Write(Language.Phrase("AddLink"))
                        __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
                End If
            End If
            ' Closes the outer grid table opened before the upper panel. It is written in every
            ' mode, export included.
            __w.Write(vbCrLf & "</td></tr></table>" & vbCrLf)
            If UserType.Export = "" AndAlso UserType.CurrentAction = "" Then
            End If
            ' The page footer is written after the grid in every mode, before the optional startup
            ' script.
            UserType_list.ShowPageFooter()
            ' The startup script block, which holds only placeholder comments, is written only in
            ' the interactive view.
            If EW_EMPTY(UserType.Export) Then
                __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
            End If
        End Sub

        ''' <summary>
        ''' Builds the control tree. It sets code page 65001 (UTF-8) and the master page file here,
        ''' early in the page life cycle, because ASP.NET accepts MasterPageFile only before PreInit
        ''' ends. It then registers the single Content template whose builder installs the render
        ''' delegate, and adds one line-break literal.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As UserTypelist)
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            Me.InitializeCulture()
            ' The "Content" name must match a content placeholder in the master page for this
            ' template to appear anywhere.
            Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        ''' <summary>
        ''' Sets the string resource pointer before building the tree, so the render delegate's
        ''' resource writes have data to read, and then registers the cached file dependencies on
        ''' this instance.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        ''' <summary>
        ''' Returns a fixed constant, so every instance of this page type reports the same hash code
        ''' to the framework.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 29495806
        End Function

        ''' <summary>
        ''' Passes the request straight to the base page's processing; no per-request work is added
        ''' here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
