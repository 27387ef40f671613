<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.InsertHtml" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title></title>
    <link id="lnkCss" runat="server" rel="stylesheet" type="text/css" />
</head>
<body>
<form id="form1" runat="server">
    <textarea id="txtHtml" rows="12" cols="50"></textarea>
    <a href="#" onclick="window.parent.TextEditor_InsertHtml(document.getElementById('txtHtml').value);window.parent.KillContextMenu();return false;"><asp:Localize runat="server" Text="<%$ Resources:incentive, Insert %>" /></a>
</form>
</body>
</html>
