<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.ExternalLinkPage" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title></title>
    <link id="lnkCss" runat="server" rel="stylesheet" type="text/css" />
</head>
<body>
<form id="form1" runat="server">
    <asp:DropDownList ID="lstType" runat="server"></asp:DropDownList>
    <input type="text" id="txtExternalLink" value="http://" />
    <input type="checkbox" id="chkOpenInNewWindow" /><span id="lblOpenInNewWindow" runat="server"><asp:Localize runat="server" Text="<%$ Resources:incentive, OpenInNewWindow %>" /></span>
    <a id="lnkAdd" runat="server" href="#" onclick="window.parent.TextEditor_InsertLinkExt(document.getElementById('txtExternalLink').value, null, document.getElementById('chkOpenInNewWindow').checked ? '_blank' : null);window.parent.KillContextMenu();return false;"><asp:Localize runat="server" Text="<%$ Resources:incentive, Insert %>" /></a>
</form>
</body>
</html>
