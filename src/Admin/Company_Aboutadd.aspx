<%@ Page Language="VB" MasterPageFile="masterpage.master" CodePage="65001" CodeBehind="Company_Aboutadd.aspx.vb" Inherits="Company_Aboutadd" %>
<%@ Import Namespace="System.Data" %>
<%@ Import Namespace="AspNetMaker9_Travel_System_Centralized" %>
<asp:Content ContentPlaceHolderID="Content" Runat="Server">
<script type="text/javascript">
var Company_About_add = new ew_Page("Company_About_add");

// extend page with ValidateForm function
Company_About_add.ValidateForm = function(fobj) {
	var infix = "";
	var elm;
	elm = fobj.elements["x" + infix + "_CompanyID"];
	if (elm && !ew_HasValue(elm))
		return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(Company_About.CompanyID.FldCaption) %>");
		elm = fobj.elements["x" + infix + "_Title_Unused"];
		if (elm && !ew_HasValue(elm))
			return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(Company_About.Title_Unused.FldCaption) %>");
		elm = fobj.elements["x" + infix + "_Sort"];
		if (elm && elm.type != "hidden" && !ew_CheckInteger(elm.value)) // skip hidden field
			return ew_OnError(this, elm, "<%= ew_JsEncode2(Company_About.Sort.FldErrMsg) %>");
		elm = fobj.elements["x" + infix + "_ApplicationIDs"];
		if (elm && !ew_HasValue(elm))
			return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(Company_About.ApplicationIDs.FldCaption) %>");

	// Call Form_CustomValidate event
	if (!this.Form_CustomValidate(fobj)) return false;
	return true;
}

// extend page with Form_CustomValidate function
Company_About_add.Form_CustomValidate =  function(fobj) { // DO NOT CHANGE THIS LINE!
	// Your custom validation code here, return false if invalid.
	return true;
}
function OptionDeleteIcon(){
	$(".ewDelIOptionBtn").show();
}

var CurrentPageID = Company_About_add.PageID = "add"; // Page ID
var ewForceSubmit = false; // If TRUE then force submit after script
var CurrentForm = document.forms[Company_About_add.FormName];
Company_About_add.ValidateRequired = true; // uses JavaScript validation
</script>
<script type="text/javascript">
<% If ew_ClientValidate Then %>
Company_About_add.ValidateRequired = true; // uses JavaScript validation
<% Else %>
Company_About_add.ValidateRequired = false; // no JavaScript validation
<% End If %>
</script>
<p><%= Language.Phrase("Add") %>&nbsp;<%= Language.Phrase("TblTypeTABLE") %><%= Company_About.TableCaption %></p>
<p class="aspnetmaker"><a href="<%= Company_About.ReturnUrl %>"><%= Language.Phrase("GoBack") %></a></p>
<% Company_About_add.ShowPageHeader() %><% Company_About_add.ShowMessage() %>
<form name="<%= Company_About_add.FormName %>" id="<%= Company_About_add.FormName %>" action="<%= ew_CurrentPage() %>" method="post" onsubmit="return Company_About_add.ValidateForm(this);">
<br />
<div>
<input type="hidden" name="t" value="Company_About">
<input type="hidden" name="a_add" id="a_add" value="A">
<div class="ewTable">
<table id="tbl_Company_Aboutadd" class="ewTableLayout" cellspacing="0">
<tr><td class="ewTableHeader">
<table cellspacing="0">
<% If Company_About.CompanyID.Visible Then %>
	<tr id="r_CompanyID"<%= Company_About.RowAttributes %>>
		<td class="ewTableHeader"><%= Company_About.CompanyID.FldCaption %><%= Language.Phrase("FieldRequiredIndicator") %></td>
		<td<%= Company_About.CompanyID.CellAttributes %>><span id="el_CompanyID">
<select id="x_CompanyID" name="x_CompanyID"<%= Company_About.CompanyID.EditAttributes %>>
<%
emptywrk = True
If ew_IsArrayList(Company_About.CompanyID.EditValue) Then ' Dropdown from db
	alwrk = Company_About.CompanyID.EditValue
	For rowcntwrk As Integer = 0 To alwrk.Count - 1
		odwrk = CType(alwrk.Item(rowcntwrk), OrderedDictionary)
		If ew_SameStr(odwrk(0), Company_About.CompanyID.CurrentValue) Then
			selwrk = " selected=""selected"""
			emptywrk = False
		Else
			selwrk = ""
		End If
%>
<option value="<%= ew_HtmlEncode(odwrk(0)) %>"<%= selwrk %>>
<%= odwrk(1) %>
</option>
<%
	Next
End If
%>
</select>
</span><%= Company_About.CompanyID.CustomMsg %></td>
	</tr>
<% End If %>
<% If Company_About.Title_Unused.Visible Then %>
	<tr id="r_Title_Unused"<%= Company_About.RowAttributes %>>
		<td class="ewTableHeader"><%= Company_About.Title_Unused.FldCaption %><%= Language.Phrase("FieldRequiredIndicator") %></td>
		<td<%= Company_About.Title_Unused.CellAttributes %>><span id="el_Title_Unused">
<input type="text" name="x_Title_Unused" id="x_Title_Unused" size="30" maxlength="500" value="<%= Company_About.Title_Unused.EditValue %>"<%= Company_About.Title_Unused.EditAttributes %> />
</span><%= Company_About.Title_Unused.CustomMsg %></td>
	</tr>
<% End If %>
<% If Company_About.Sort.Visible Then %>
	<tr id="r_Sort"<%= Company_About.RowAttributes %>>
		<td class="ewTableHeader"><%= Company_About.Sort.FldCaption %></td>
		<td<%= Company_About.Sort.CellAttributes %>><span id="el_Sort">
<input type="text" name="x_Sort" id="x_Sort" size="30" value="<%= Company_About.Sort.EditValue %>"<%= Company_About.Sort.EditAttributes %> />
</span><%= Company_About.Sort.CustomMsg %></td>
	</tr>
<% End If %>
<% If Company_About.Show.Visible Then %>
	<tr id="r_Show"<%= Company_About.RowAttributes %>>
		<td class="ewTableHeader"><%= Company_About.Show.FldCaption %></td>
		<td<%= Company_About.Show.CellAttributes %>><span id="el_Show">
<%
If ew_SameStr(Company_About.Show.CurrentValue, "1") Then
	selwrk = " checked=""checked"""
Else
	selwrk = ""
End If
%>
<input type="checkbox" name="x_Show" id="x_Show" value="1"<%= selwrk %><%= Company_About.Show.EditAttributes %> />
</span><%= Company_About.Show.CustomMsg %></td>
	</tr>
<% End If %>
<% If Company_About.ApplicationIDs.Visible Then %>
	<tr id="r_ApplicationIDs"<%= Company_About.RowAttributes %>>
		<td class="ewTableHeader"><%= Company_About.ApplicationIDs.FldCaption %><%= Language.Phrase("FieldRequiredIndicator") %></td>
		<td<%= Company_About.ApplicationIDs.CellAttributes %>><span id="el_ApplicationIDs">
<div id="tp_x_ApplicationIDs" class="<%= EW_TEMPLATE_CLASS %>"><input type="checkbox" name="x_ApplicationIDs" id="x_ApplicationIDs" value="{value}"<%= Company_About.ApplicationIDs.EditAttributes %> /></div>
<div id="dsl_x_ApplicationIDs" data-repeatcolumn="8" class="ewItemList">
<%
emptywrk = True
If ew_IsArrayList(Company_About.ApplicationIDs.EditValue) Then ' Dropdown from db
	alwrk = Company_About.ApplicationIDs.EditValue
	armultiwrk = Convert.ToString(Company_About.ApplicationIDs.CurrentValue).Split(",")
	For rowcntwrk As Integer = 0 To alwrk.Count - 1
		odwrk = CType(alwrk.Item(rowcntwrk), OrderedDictionary)
		selwrk = ""
		For i As Integer = 0 To armultiwrk.GetUpperBound(0)
			If ew_SameStr(odwrk(0), armultiwrk(i)) Then
				selwrk = " checked=""checked"""
				emptywrk = False
Exit For
			End If
		Next
%><%= ew_RepeatColumnTable(alwrk.Count - 1, rowcntwrk, 8, 1) %>
<label><input type="checkbox" name="x_ApplicationIDs" id="x_ApplicationIDs" value="<%= ew_HtmlEncode(odwrk(0)) %>"<%= selwrk %><%= Company_About.ApplicationIDs.EditAttributes %> /><%= odwrk(1) %></label>
<%= ew_RepeatColumnTable(alwrk.Count - 1, rowcntwrk, 8, 2) %>
<%
	Next
End If
%>
</div>
</span><%= Company_About.ApplicationIDs.CustomMsg %></td>
	</tr>
<% End If %>
</table>
</div>
</td></tr></table>
<p />
<% If Company_About.CurrentDetailTable = "Company_AboutDictionary" AndAlso Company_AboutDictionary.DetailAdd Then %>
<br />
<%
Dim sHdrDetParam as String = Company_AboutDictionary.DetailParms
sHdrDetParam = sHdrDetParam & "&" & "AboutID=" & ew_UrlEncode(Company_AboutDictionary.AboutID.CurrentValue)
sHdrDetParam = sHdrDetParam & "&" & "mastereventcancelled=" & IIf(Company_About.EventCancelled, "1", "0")
Server.Execute("Company_AboutDictionarygrid.aspx?" & sHdrDetParam)
%>
<br />
<% End If %>
<input type="submit" name="btnAction" id="btnAction" value="<%= ew_BtnCaption(Language.Phrase("AddBtn")) %>" />
</form>
<% Company_About_add.ShowPageFooter() %>
<script language="JavaScript" type="text/javascript">
<!--
// Write your table-specific startup script here
// document.write("page loaded");
//-->
</script>
</asp:Content>
