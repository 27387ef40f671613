<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.InitUser" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:DropDownList ID="lstLanguage" runat="server"></incentive:DropDownList>
    <incentive:CustomPageContainer ID="ctlCustomPageContainer" runat="server"></incentive:CustomPageContainer>
    <incentive:Button ID="btnContinue" runat="server"></incentive:Button>
</asp:Content>
