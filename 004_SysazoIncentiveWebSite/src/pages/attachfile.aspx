<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.AttachFile" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title></title>
    <link id="lnkCss" runat="server" rel="stylesheet" type="text/css" />
</head>
<body>
<form id="form1" runat="server">
    <input type="file" id="file" runat="server" />
    <asp:TextBox ID="altTitle" runat="server"></asp:TextBox>
    <asp:TextBox ID="description" runat="server"></asp:TextBox>
    <asp:Button ID="upload" runat="server" Text="<%$ Resources:incentive, Upload %>"></asp:Button>
</form>
</body>
</html>
