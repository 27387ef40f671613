<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.ExternalImagePage" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title></title>
    <link id="lnkCss" runat="server" rel="stylesheet" type="text/css" />
</head>
<body>
<form id="form1" runat="server">
    <asp:Localize runat="server" Text="<%$ Resources:incentive, ImageAddress %>" /> <input type="text" id="txtImageUrl" value="http://" />
    <asp:Localize runat="server" Text="<%$ Resources:incentive, AlternativeText %>" /> <input type="text" id="txtAlternativeText" />
    <a id="anchorAdd" runat="server" href="#" onclick="window.parent.TextEditor_InsertImage(document.getElementById('txtImageUrl').value, document.getElementById('txtAlternativeText').value);window.parent.KillContextMenu();return false;"><asp:Localize runat="server" Text="<%$ Resources:incentive, Insert %>" /></a>
</form>
</body>
</html>
