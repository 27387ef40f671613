<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.PageException" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title></title>
</head>
<body>
<form id="frm1" runat="server">
    <asp:Literal ID="lblSource" runat="server"></asp:Literal>
    <asp:Literal ID="lblModule" runat="server"></asp:Literal>
    <asp:Literal ID="lblIpAddress" runat="server"></asp:Literal>
    <asp:Literal ID="lblStackTrace" runat="server"></asp:Literal>
    <asp:Literal ID="lblHttpHeaders" runat="server"></asp:Literal>
    <div id="divSendTitle" runat="server"></div>
    <div id="divSendBody" runat="server"></div>
    <asp:Localize ID="Localize1" runat="server"></asp:Localize>
    <incentive:TextBox ID="txtFeedback" runat="server"></incentive:TextBox>
    <asp:LinkButton ID="btnSendReport" runat="server" Text="Send report"></asp:LinkButton>
</form>
</body>
</html>
