<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.Widgets" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <uc:WidgetFrame ID="ctlFrame" runat="server"></uc:WidgetFrame>
</asp:Content>
