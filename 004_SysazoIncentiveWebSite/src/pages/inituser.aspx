<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.InitUser" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <label>Language</label> <incentive:DropDownList ID="lstLanguage" runat="server"></incentive:DropDownList>
    <incentive:CustomPageContainer ID="ctlCustomPageContainer" runat="server" Template="usercontent"></incentive:CustomPageContainer>
    <incentive:Button ID="btnContinue" runat="server" Text="Continue"></incentive:Button>
</asp:Content>
