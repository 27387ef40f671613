<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.LinkToUser" %>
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
    <asp:Panel ID="pnlSearch" runat="server"></asp:Panel>
    <incentive:TextBox ID="txtQuery" runat="server"></incentive:TextBox>
    <asp:LinkButton ID="lnkSearch" runat="server" Text="<%$ Resources:incentive, Search %>"></asp:LinkButton>
    <div id="divResultItems"><ul>
    <incentive:Repeater ID="repItems" runat="server"><ItemTemplate><li><a id="anchorItem" runat="server"></a></li></ItemTemplate></incentive:Repeater>
    <li id="liNoResult" runat="server"></li>
    </ul></div>
    <asp:LinkButton ID="lnkPrevious" runat="server" OnClick="Navigate_OnClick" Text="&lt;"></asp:LinkButton>
    <asp:LinkButton ID="lnkNext" runat="server" OnClick="Navigate_OnClick" Text="&gt;"></asp:LinkButton>
</form>
</body>
</html>
