<%@ Control Language="VB" %>
<ul id="ewMenu">
<li><a href="Companyadd.aspx">Add Company</a></li>
<li><a href="Company_Aboutadd.aspx">Add Company About</a></li>
<li><a href="HomeSectionadd.aspx">Add Home Section</a></li>
<li><a href="UserTypelist.aspx">User Types</a></li>
<li><a href="SiteManagementedit.aspx?ID=1">Site Management</a></li>
<li><a href="zLanguageedit.aspx?LanguageID=1">Language</a></li>
</ul>
