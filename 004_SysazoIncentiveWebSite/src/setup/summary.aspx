<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Setup._summary" MasterPageFile="~/setup/setup.master" %>
<asp:Content ContentPlaceHolderID="contentPlh" runat="server">
    <div id="subtitle" runat="server"></div>
    <div id="summary" runat="server"></div>
    <div id="msg" runat="server" visible="false"></div>
</asp:Content>
<asp:Content ContentPlaceHolderID="navigationPlh" runat="server">
    <asp:LinkButton ID="btnNext" runat="server" Text="Next"></asp:LinkButton>
    <asp:LinkButton ID="btnRefresh" runat="server" Text="Refresh" Visible="false"></asp:LinkButton>
</asp:Content>
