<%@ Page Language="VB" CodePage="65001" CodeBehind="CompanyDictionarygrid.aspx.vb" Inherits="CompanyDictionarygrid" %>
<%@ Import Namespace="AspNetMaker9_Travel_System_Centralized" %>
<p class="aspnetmaker ewTitle"><%= Language.Phrase("TblTypeTABLE") %><%= CompanyDictionary.TableCaption %></p>
<table class="ewGrid"><tr><td>
<div class="ewGridMiddlePanel">
<table cellspacing="0" class="ewTable" id="tbl_CompanyDictionarygrid">
	<thead><tr class="ewTableHeader"><td><%= CompanyDictionary.LanguageID.FldCaption %></td><td><%= CompanyDictionary.Name.FldCaption %></td></tr></thead>
	<tbody>
<% For row As Integer = 1 To CompanyDictionary_grid.KeyCount %>
<% CompanyDictionary_grid.LoadRow(row) %>
	<tr>
		<td><select name="x<%= row %>_LanguageID" id="x<%= row %>_LanguageID">
<option value=""><%= Language.Phrase("PleaseSelect") %></option>
<% For Each lang As OrderedDictionary In CompanyDictionary_grid.Languages %>
<option value="<%= lang(0) %>"<%= If(ew_SameStr(lang(0), CompanyDictionary.LanguageID.CurrentValue), " selected=""selected""", "") %>><%= ew_HtmlEncode(lang(1)) %></option>
<% Next %>
		</select></td>
		<td><input type="text" name="x<%= row %>_Name" id="x<%= row %>_Name" size="30" maxlength="100" value="<%= ew_HtmlEncode(CompanyDictionary.Name.CurrentValue) %>" /></td>
	</tr>
<% Next %>
	</tbody>
</table>
</div>
</td></tr></table>
<input type="hidden" name="key_count" id="key_count" value="<%= CompanyDictionary_grid.KeyCount %>" />
