<%@ Page Language="VB" CodeBehind="ewlookup.aspx.vb" Inherits="ewlookup" %>
