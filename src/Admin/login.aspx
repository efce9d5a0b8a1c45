<%@ Page Language="VB" MasterPageFile="masterpage.master" CodePage="65001" CodeBehind="login.aspx.vb" Inherits="login" %>
<%@ Import Namespace="AspNetMaker9_Travel_System_Centralized" %>
<asp:Content ContentPlaceHolderID="Content" Runat="Server">
<p class="aspnetmaker ewTitle"><%= Language.Phrase("Login") %></p>
<% login_page.ShowMessage() %>
<form name="flogin" id="flogin" action="login.aspx" method="post">
<table class="ewTable">
	<tr><td class="ewTableHeader"><%= Language.Phrase("UserName") %></td><td><input type="text" name="username" id="username" value="<%= ew_HtmlEncode(login_page.Username) %>" /></td></tr>
	<tr><td class="ewTableHeader"><%= Language.Phrase("Password") %></td><td><input type="password" name="password" id="password" /></td></tr>
</table>
<p /><input type="submit" name="btnSubmit" id="btnSubmit" value="<%= ew_BtnCaption(Language.Phrase("LoginBtn")) %>" />
</form>
</asp:Content>
