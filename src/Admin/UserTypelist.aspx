<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="UserTypelist.aspx.vb" Inherits="UserTypelist" MasterPageFile="masterpage.master" CodePage="65001" %>
<asp:Content ID="Content" ContentPlaceHolderID="Content" runat="server">
	<% If EW_EMPTY(UserType.Export) Then %> 
	<script language="JavaScript" type="text/javascript">
	<!-- 
	// Call start-up script for table
	UserType_list.ValidateRequired = true; // uses JavaScript validation
	//-->
	</script>
	<% End If %>
	<% If Not EW_EMPTY(UserType.Export) AndAlso UserType.Export = "print" Then %>
	<% End If %>
<%
	' Load recordset
	UserType_list.Recordset = UserType_list.LoadRecordset()

	' Set up start record position
	UserType_list.StartRec = 1

	' Set the last record to display
	If UserType_list.DisplayRecs <= 0 Then
		UserType_list.DisplayRecs = UserType_list.TotalRecs
	End If
	If Not (UserType.ExportAll AndAlso EW_NOT_EMPTY(UserType.Export)) Then
		UserType_list.SetUpStartRec() ' Set up start record position
	End If
%>
	<p class="aspnetmaker ewTitle" style="white-space: nowrap;"><%= Language.Phrase("TblTypeTABLE") %><%= UserType.TableCaption %>&nbsp;&nbsp;<% UserType_list.ExportOptions.Render("body") %></p>
	<% UserType_list.ShowPageHeader() %>
	<% UserType_list.ShowMessage() %>
	<br />
	<table cellspacing="0" class="ewGrid"><tr><td class="ewGridContent">
	<% If EW_EMPTY(UserType.Export) Then %> 
	<div class="ewGridUpperPanel">
	<% If UserType.CurrentAction <> "gridadd" AndAlso UserType.CurrentAction <> "gridedit" Then %>
	<form name="ewpagerform" id="ewpagerform" class="ewForm">
	<table border="0" cellspacing="0" cellpadding="0" class="ewPager">
	<tr><td>
	<% If UserType_list.Pager Is Nothing Then ' Create pager if not exists %>
	<% UserType_list.Pager = New cPrevNextPager(UserType_list.StartRec, UserType_list.DisplayRecs, UserType_list.TotalRecs) %>
	<% End If %>
	<% If UserType_list.Pager.RecordCount > 0 Then %>
	<table border="0" cellspacing="0" cellpadding="0"><tr><td><span class="aspnetmaker"><%= Language.Phrase("Page") %>&nbsp;</span></td>
<!--first page button-->
	<% If UserType_list.Pager.FirstButton.Enabled Then %>
	<td><a href="<%= UserType_list.PageUrl %>start=<%= UserType_list.Pager.FirstButton.Start %>"><img src="aspximages/first.gif" alt="<%= Language.Phrase("PagerFirst") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/firstdisab.gif" alt="<%= Language.Phrase("PagerFirst") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--previous page button-->
	<% If UserType_list.Pager.PrevButton.Enabled Then %>
	<td><a href="<%= UserType_list.PageUrl %>start=<%= UserType_list.Pager.PrevButton.Start %>"><img src="aspximages/prev.gif" alt="<%= Language.Phrase("PagerPrevious") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/prevdisab.gif" alt="<%= Language.Phrase("PagerPrevious") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--current page number-->
	<td><input type="text" name="pageno" id="pageno" value="<%= UserType_list.Pager.CurrentPage %>" size="4" /></td>
<!--next page button-->
	<% If UserType_list.Pager.NextButton.Enabled Then %>
	<td><a href="<%= UserType_list.PageUrl %>start=<%= UserType_list.Pager.NextButton.Start %>"><img src="aspximages/next.gif" alt="<%= Language.Phrase("PagerNext") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/nextdisab.gif" alt="<%= Language.Phrase("PagerNext") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--last page button-->
	<% If UserType_list.Pager.LastButton.Enabled Then %>
	<td><a href="<%= UserType_list.PageUrl %>start=<%= UserType_list.Pager.LastButton.Start %>"><img src="aspximages/last.gif" alt="<%= Language.Phrase("PagerLast") %>" width="16" height="16" border="0"></a></td>	
	<% Else %>
	<td><img src="aspximages/lastdisab.gif" alt="<%= Language.Phrase("PagerLast") %>" width="16" height="16" border="0"></td>
	<% End If %>
	<td><span class="aspnetmaker">&nbsp;<%= Language.Phrase("Of") %>&nbsp;<%= UserType_list.Pager.PageCount %></span></td>
	</tr></table>
	</td>	
	<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>
	<td>
	<span class="aspnetmaker"><%= Language.Phrase("Record") %>&nbsp;<%= UserType_list.Pager.FromIndex %>&nbsp;<%= Language.Phrase("To") %>&nbsp;<%= UserType_list.Pager.ToIndex %>&nbsp;<%= Language.Phrase("Of") %>&nbsp;<%= UserType_list.Pager.RecordCount %></span>
	<% Else %>
	<% If Security.CanList Then %>
	<% If UserType_list.SearchWhere = "0=101" Then %>
	<span class="aspnetmaker"><%= Language.Phrase("EnterSearchCriteria") %></span>
	<% Else %>
	<span class="aspnetmaker"><%= Language.Phrase("NoRecord") %></span>
	<% End If %>
	<% Else %>
	<span class="aspnetmaker"><%= Language.Phrase("NoPermission") %></span>
	<% End If %>
	<% End If %>
		</td>
	<% If UserType_list.TotalRecs > 0 Then %>
		<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>
		<td><table border="0" cellspacing="0" cellpadding="0"><tr><td><%= Language.Phrase("RecordsPerPage") %>&nbsp;</td><td>
<input type="hidden" id="t" name="t" value="UserType" />
<select name="RecPerPage" id="RecPerPage" onchange="this.form.submit();" class="aspnetmaker">
<option value="20"<% If UserType_list.DisplayRecs = 20 Then %> selected="selected"<% End If %>>20</option>
<option value="50"<% If UserType_list.DisplayRecs = 50 Then %> selected="selected"<% End If %>>50</option>
<option value="100"<% If UserType_list.DisplayRecs = 100 Then %> selected="selected"<% End If %>>100</option>
</select></td></tr></table>
		</td>
	<% End If %>
	</tr>
</table>
</form>
	<% End If %>
	<div class="aspnetmaker">
	<% If Security.CanAdd Then %>
	<a class="ewGridLink" href="<%= UserType_list.AddUrl %>"><%= Language.Phrase("AddLink") %></a>&nbsp;&nbsp;
	<% End If %>
	</div>
	</div>
	<% End If %>
	<form name="fUserTypelist" id="fUserTypelist" class="ewForm" method="post">
	<input type="hidden" name="t" id="t" value="UserType" />
	<div id="gmp_UserType" class="ewGridMiddlePanel">
	<% If UserType_list.TotalRecs > 0 Then %>
	<table cellspacing="0" data-rowhighlightclass="ewTableHighlightRow" data-rowselectclass="ewTableSelectRow" data-roweditclass="ewTableEditRow" class="ewTable ewTableSeparate">
<%= UserType.TableCustomInnerHtml %>
<thead><!-- Table header -->
	<tr class="ewTableHeader">
	<% UserType_list.RenderListOptions() %>
	<% UserType_list.ListOptions.Render("header", "left") %>
	<% If UserType.UserTypeID.Visible Then %>
		<% If UserType.SortUrl(UserType.UserTypeID) = "" Then %>
		<td><%= UserType.UserTypeID.FldCaption %></td>
	<% Else %>
		<td><div class="ewPointer" onmousedown="ew_Sort(event,'<%= UserType.SortUrl(UserType.UserTypeID) %>',1);">
			<table cellspacing="0" class="ewTableHeaderBtn"><thead><tr><td><%= UserType.UserTypeID.FldCaption %></td><td style="width: 10px;"><% If UserType.UserTypeID.Sort = "ASC" Then %><img src="aspximages/sortup.gif" width="10" height="9" border="0"><% ElseIf UserType.UserTypeID.Sort = "DESC" Then %><img src="aspximages/sortdown.gif" width="10" height="9" border="0"><% End If %></td></tr></thead></table>
		</div></td>
	<% End If %>
	<% End If %>
	<% If UserType.UserTypeName.Visible Then %>
		<% If UserType.SortUrl(UserType.UserTypeName) = "" Then %>
		<td><%= UserType.UserTypeName.FldCaption %></td>
	<% Else %>
		<td><div class="ewPointer" onmousedown="ew_Sort(event,'<%= UserType.SortUrl(UserType.UserTypeName) %>',1);">
			<table cellspacing="0" class="ewTableHeaderBtn"><thead><tr><td><%= UserType.UserTypeName.FldCaption %></td><td style="width: 10px;"><% If UserType.UserTypeName.Sort = "ASC" Then %><img src="aspximages/sortup.gif" width="10" height="9" border="0"><% ElseIf UserType.UserTypeName.Sort = "DESC" Then %><img src="aspximages/sortdown.gif" width="10" height="9" border="0"><% End If %></td></tr></thead></table>
		</div></td>
	<% End If %>
	<% End If %>
	<% If UserType.Sort.Visible Then %>
		<% If UserType.SortUrl(UserType.Sort) = "" Then %>
		<td><%= UserType.Sort.FldCaption %></td>
	<% Else %>
		<td><div class="ewPointer" onmousedown="ew_Sort(event,'<%= UserType.SortUrl(UserType.Sort) %>',1);">
			<table cellspacing="0" class="ewTableHeaderBtn"><thead><tr><td><%= UserType.Sort.FldCaption %></td><td style="width: 10px;"><% If UserType.Sort.Sort = "ASC" Then %><img src="aspximages/sortup.gif" width="10" height="9" border="0"><% ElseIf UserType.Sort.Sort = "DESC" Then %><img src="aspximages/sortdown.gif" width="10" height="9" border="0"><% End If %></td></tr></thead></table>
		</div></td>
	<% End If %>
	<% End If %>
	<% If UserType.Show.Visible Then %>
		<% If UserType.SortUrl(UserType.Show) = "" Then %>
		<td><%= UserType.Show.FldCaption %></td>
	<% Else %>
		<td><div class="ewPointer" onmousedown="ew_Sort(event,'<%= UserType.SortUrl(UserType.Show) %>',1);">
			<table cellspacing="0" class="ewTableHeaderBtn"><thead><tr><td><%= UserType.Show.FldCaption %></td><td style="width: 10px;"><% If UserType.Show.Sort = "ASC" Then %><img src="aspximages/sortup.gif" width="10" height="9" border="0"><% ElseIf UserType.Show.Sort = "DESC" Then %><img src="aspximages/sortdown.gif" width="10" height="9" border="0"><% End If %></td></tr></thead></table>
		</div></td>
	<% End If %>
	<% End If %>
	<% UserType_list.ListOptions.Render("header", "right") %>
	</tr>
</thead>
<tbody><!-- Table body -->
<% 
	If UserType.ExportAll AndAlso EW_NOT_EMPTY(UserType.Export) Then
		UserType_list.StopRec = UserType_list.TotalRecs
	Else
		If UserType_list.TotalRecs > UserType_list.StartRec + UserType_list.DisplayRecs - 1 Then
			UserType_list.StopRec = UserType_list.StartRec + UserType_list.DisplayRecs - 1
		Else
			UserType_list.StopRec = UserType_list.TotalRecs
		End If
	End If
		If UserType_list.Recordset IsNot Nothing AndAlso UserType_list.Recordset.HasRows Then
			Dim i As Integer
			For i = 1 To UserType_list.StartRec - 1
				If UserType_list.Recordset.Read() Then
					UserType_list.RecCnt += 1
				End If
			Next
	   	Else
			If Not UserType.AllowAddDeleteRow AndAlso UserType_list.StopRec = 0 Then
				UserType_list.StopRec = UserType.GridAddRowCount
			End If
		End If

	' Initialize aggregate
	UserType.RowType = EW_ROWTYPE_AGGREGATEINIT ' Render aggregate row
	UserType.ResetAttrs()
	UserType_list.RenderRow()
	UserType_list.RowCnt = 0
	Dim bEof As Boolean = False ' Recordset EOF (for repeated table)
	Do While UserType_list.RecCnt < UserType_list.StopRec
		If UserType.CurrentAction <> "gridadd" Then
			If Not bEof Then
				bEof = Not UserType_list.Recordset.Read()
			End If
		End If
		UserType_list.RecCnt += 1
		If UserType_list.RecCnt >= UserType_list.StartRec Then
			UserType_list.RowCnt += 1
			UserType_list.KeyCount = EW_CONVERT_TO_INT(UserType_list.RowIndex)

			' Init row class and style
			UserType.ResetAttrs()
			UserType.CssClass = ""
			If UserType.CurrentAction = "gridadd" Then
			Else
				UserType_list.LoadRowValues(UserType_list.Recordset) ' Load row values
			End If
			UserType.RowType = EW_ROWTYPE_VIEW ' Render list row
			EW_SETATTR(UserType.RowAttrs, New String(2, 1) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
			UserType_list.RenderRow()
			UserType_list.RenderListOptions()
%>
	<tr<%= UserType.RowAttributes %>>
<% 
	UserType_list.ListOptions.Render("body", "left") 
%>
	<% If UserType.UserTypeID.Visible Then %>
		<td<%= UserType.UserTypeID.CellAttributes %>>
<div<%= UserType.UserTypeID.ViewAttributes %>><%= UserType.UserTypeID.ListViewValue %></div>
<a name="<%= UserType_list.PageObjName & "_row_" & UserType_list.RowCnt %>" id="<%= UserType_list.PageObjName & "_row_" & UserType_list.RowCnt %>"></a></td>
	<% End If %>
	<% If UserType.UserTypeName.Visible Then %>
		<td<%= UserType.UserTypeName.CellAttributes %>>
<div<%= UserType.UserTypeName.ViewAttributes %>><%= UserType.UserTypeName.ListViewValue %></div>
</td>
	<% End If %>
	<% If UserType.Sort.Visible Then %>
		<td<%= UserType.Sort.CellAttributes %>>
<div<%= UserType.Sort.ViewAttributes %>><%= UserType.Sort.ListViewValue %></div>
</td>
	<% End If %>
	<% If UserType.Show.Visible Then %>
		<td<%= UserType.Show.CellAttributes %>>
<% If Convert.ToString(UserType.Show.CurrentValue) = "1" Then %>
<input type="checkbox" value="<%= UserType.Show.ListViewValue %>" checked onclick="this.form.reset();" disabled="disabled" />
<% Else %>
<input type="checkbox" value="<%= UserType.Show.ListViewValue %>" onclick="this.form.reset();" disabled="disabled" />
<% End If %>
</td>
	<% End If %>
<% 
	UserType_list.ListOptions.Render("body", "right") 
%>
	</tr>
<%
		End If ' End If UserType_list.RecCnt
	Loop
%>
</tbody>
</table>
<% End If %>
</div>
	</form>
<%
	If UserType_list.Recordset IsNot Nothing Then
		UserType_list.Recordset.Close()
		UserType_list.Recordset.Dispose()
	End If
%> 
	<% If UserType_list.TotalRecs > 0 Then %> 
	<% If EW_EMPTY(UserType.Export) Then %>
	<div class="ewGridLowerPanel">
	<% If UserType.CurrentAction <> "gridadd" AndAlso UserType.CurrentAction <> "gridedit" Then %>
	<form name="ewpagerform" id="ewpagerform" class="ewForm">
	<table border="0" cellspacing="0" cellpadding="0" class="ewPager">
	<tr><td>
	<% If UserType_list.Pager Is Nothing Then ' Create pager if not exists %>
	<% UserType_list.Pager = New cPrevNextPager(UserType_list.StartRec, UserType_list.DisplayRecs, UserType_list.TotalRecs) %>
	<% End If %>
	<% If UserType_list.Pager.RecordCount > 0 Then %>
	<table border="0" cellspacing="0" cellpadding="0"><tr><td><span class="aspnetmaker"><%= Language.Phrase("Page") %>&nbsp;</span></td>
<!--first page button-->
	<% If UserType_list.Pager.FirstButton.Enabled Then %>
	<td><a href="<%= UserType_list.PageUrl %>start=<%= UserType_list.Pager.FirstButton.Start %>"><img src="aspximages/first.gif" alt="<%= Language.Phrase("PagerFirst") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/firstdisab.gif" alt="<%= Language.Phrase("PagerFirst") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--previous page button-->
	<% If UserType_list.Pager.PrevButton.Enabled Then %>
	<td><a href="<%= UserType_list.PageUrl %>start=<%= UserType_list.Pager.PrevButton.Start %>"><img src="aspximages/prev.gif" alt="<%= Language.Phrase("PagerPrevious") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/prevdisab.gif" alt="<%= Language.Phrase("PagerPrevious") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--current page number-->
	<td><input type="text" name="pageno" id="pageno" value="<%= UserType_list.Pager.CurrentPage %>" size="4" /></td>
<!--next page button-->
	<% If UserType_list.Pager.NextButton.Enabled Then %>
	<td><a href="<%= UserType_list.PageUrl %>start=<%= UserType_list.Pager.NextButton.Start %>"><img src="aspximages/next.gif" alt="<%= Language.Phrase("PagerNext") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/nextdisab.gif" alt="<%= Language.Phrase("PagerNext") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--last page button-->
	<% If UserType_list.Pager.LastButton.Enabled Then %>
	<td><a href="<%= UserType_list.PageUrl %>start=<%= UserType_list.Pager.LastButton.Start %>"><img src="aspximages/last.gif" alt="<%= Language.Phrase("PagerLast") %>" width="16" height="16" border="0"></a></td>	
	<% Else %>
	<td><img src="aspximages/lastdisab.gif" alt="<%= Language.Phrase("PagerLast") %>" width="16" height="16" border="0"></td>
	<% End If %>
	<td><span class="aspnetmaker">&nbsp;<%= Language.Phrase("Of") %>&nbsp;<%= UserType_list.Pager.PageCount %></span></td>
	</tr></table>
	</td>	
	<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>
	<td>
	<span class="aspnetmaker"><%= Language.Phrase("Record") %>&nbsp;<%= UserType_list.Pager.FromIndex %>&nbsp;<%= Language.Phrase("To") %>&nbsp;<%= UserType_list.Pager.ToIndex %>&nbsp;<%= Language.Phrase("Of") %>&nbsp;<%= UserType_list.Pager.RecordCount %></span>
	<% Else %>
	<% If Security.CanList Then %>
	<% If UserType_list.SearchWhere = "0=101" Then %>
	<span class="aspnetmaker"><%= Language.Phrase("EnterSearchCriteria") %></span>
	<% Else %>
	<span class="aspnetmaker"><%= Language.Phrase("NoRecord") %></span>
	<% End If %>
	<% Else %>
	<span class="aspnetmaker"><%= Language.Phrase("NoPermission") %></span>
	<% End If %>
	<% End If %>
		</td>
	<% If UserType_list.TotalRecs > 0 Then %>
		<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>
		<td><table border="0" cellspacing="0" cellpadding="0"><tr><td><%= Language.Phrase("RecordsPerPage") %>&nbsp;</td><td>
<input type="hidden" id="t" name="t" value="UserType" />
<select name="RecPerPage" id="RecPerPage" onchange="this.form.submit();" class="aspnetmaker">
<option value="20"<% If UserType_list.DisplayRecs = 20 Then %> selected="selected"<% End If %>>20</option>
<option value="50"<% If UserType_list.DisplayRecs = 50 Then %> selected="selected"<% End If %>>50</option>
<option value="100"<% If UserType_list.DisplayRecs = 100 Then %> selected="selected"<% End If %>>100</option>
</select></td></tr></table>
		</td>
	<% End If %>
	</tr>
</table>
</form>
	<% End If %>
	<div class="aspnetmaker">
	<% If Security.CanAdd Then %>
	<a class="ewGridLink" href="<%= UserType_list.AddUrl %>"><%= Language.Phrase("AddLink") %></a>&nbsp;&nbsp;
	<% End If %>
	</div>
	</div>
	<% End If %>
	<% End If %>
	</td></tr></table>
<%
If UserType.Export = "" AndAlso UserType.CurrentAction = "" Then
%>
<% End If %>
	<% UserType_list.ShowPageFooter() %> 
	<% If EW_EMPTY(UserType.Export) Then %> 
<script language="JavaScript" type="text/javascript">
<!--
// Write your table-specific startup script here
// document.write("page loaded");
//-->
</script>
	<% End If %> 
</asp:Content>
