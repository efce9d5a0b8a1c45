<%@ Page Language="VB" CodePage="65001" CodeBehind="Company_AboutDictionarygrid.aspx.vb" Inherits="Company_AboutDictionarygrid" %>
<%@ Import Namespace="AspNetMaker9_Travel_System_Centralized" %>
<p class="aspnetmaker ewTitle"><%= Language.Phrase("TblTypeTABLE") %><%= Company_AboutDictionary.TableCaption %></p>
<table class="ewGrid"><tr><td>
<div class="ewGridMiddlePanel">
<table cellspacing="0" class="ewTable" id="tbl_Company_AboutDictionarygrid">
	<thead><tr class="ewTableHeader"><td><%= Company_AboutDictionary.LanguageID.FldCaption %></td><td><%= Company_AboutDictionary.Title.FldCaption %></td><td><%= Company_AboutDictionary.Description.FldCaption %></td></tr></thead>
	<tbody>
<% For row As Integer = 1 To Company_AboutDictionary_grid.KeyCount %>
<% Company_AboutDictionary_grid.LoadRow(row) %>
	<tr>
		<td><select name="x<%= row %>_LanguageID" id="x<%= row %>_LanguageID">
<option value=""><%= Language.Phrase("PleaseSelect") %></option>
<% For Each lang As OrderedDictionary In Company_AboutDictionary_grid.Languages %>
<option value="<%= lang(0) %>"<%= If(ew_SameStr(lang(0), Company_AboutDictionary.LanguageID.CurrentValue), " selected=""selected""", "") %>><%= ew_HtmlEncode(lang(1)) %></option>
<% Next %>
		</select></td>
		<td><input type="text" name="x<%= row %>_Title" id="x<%= row %>_Title" size="30" maxlength="500" value="<%= ew_HtmlEncode(Company_AboutDictionary.Title.CurrentValue) %>" /></td>
		<td><textarea name="x<%= row %>_Description" id="x<%= row %>_Description" cols="35" rows="4"><%= ew_HtmlEncode(Company_AboutDictionary.Description.CurrentValue) %></textarea></td>
	</tr>
<% Next %>
	</tbody>
</table>
</div>
</td></tr></table>
<input type="hidden" name="key_count" id="key_count" value="<%= Company_AboutDictionary_grid.KeyCount %>" />
