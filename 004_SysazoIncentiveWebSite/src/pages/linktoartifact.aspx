<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.LinkToWidget" %>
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
    <incentive:Repeater ID="repWidgets" runat="server"><ItemTemplate><li><a id="anchorItem" runat="server"></a></li></ItemTemplate></incentive:Repeater>
    <li id="liNoResult" runat="server"></li>
    <asp:LinkButton ID="lnkPrevious" runat="server" OnClick="Navigate_OnClick" Text="&lt;"></asp:LinkButton>
    <asp:LinkButton ID="lnkNext" runat="server" OnClick="Navigate_OnClick" Text="&gt;"></asp:LinkButton>
</form>
</body>
</html>
