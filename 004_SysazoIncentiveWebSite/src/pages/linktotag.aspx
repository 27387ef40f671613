<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.LinkToTag" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title></title>
    <link id="lnkCss" runat="server" rel="stylesheet" type="text/css" />
</head>
<body>
<form id="form1" runat="server">
    <asp:ScriptManager ID="ctlSM" runat="server"></asp:ScriptManager>
    <asp:UpdatePanel ID="ctlUpd1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
    <asp:RadioButtonList ID="ctlTarget" runat="server" AutoPostBack="true"><asp:ListItem Value="0">Article</asp:ListItem><asp:ListItem Value="1">Post</asp:ListItem><asp:ListItem Value="2">Comments</asp:ListItem></asp:RadioButtonList>
    <uc:TagCloud ID="ctrlTagCloud" runat="server"></uc:TagCloud>
</form>
</body>
</html>
