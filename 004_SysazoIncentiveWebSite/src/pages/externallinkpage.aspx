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
    <input type="text" id="txtExternalLink" />
    <span id="lblOpenInNewWindow" runat="server"></span>
    <a id="lnkAdd" runat="server"></a>
</form>
</body>
</html>
