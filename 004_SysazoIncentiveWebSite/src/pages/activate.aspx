<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.ActivatePage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <incentive:Button ID="btnActivate" runat="server" Text="<%$ Resources:incentive, ActivateUser %>"></incentive:Button>
        <incentive:AnchorButton ID="btnDelete" runat="server" Text="<%$ Resources:incentive, Delete %>"></incentive:AnchorButton>
    </incentive:FormBody>
</asp:Content>
