<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.EditUserProfile" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="frmBody" runat="server">
        <asp:Image ID="imgProfile" runat="server"></asp:Image>
        <label>Language</label> <incentive:DropDownList ID="lstLanguage" runat="server"></incentive:DropDownList>
        <incentive:FormBodyItem ID="lblUpload" runat="server">
            <uc:Upload ID="ctlUpload" runat="server"></uc:Upload>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="mobile" runat="server" Text="Mobile">
            <div id="pincodeContainer" runat="server"></div>
            <asp:Label ID="pinCode" runat="server"></asp:Label>
            <div id="statusContainer" runat="server"></div>
            <asp:Label ID="activatedStatus" runat="server"></asp:Label>
            <div id="proxyContainer" runat="server"></div>
            <asp:Label ID="proxyAddress" runat="server"></asp:Label>
        </incentive:FormBodyItem>
        <incentive:Button ID="activateProxy" runat="server"></incentive:Button>
        <incentive:CustomPageContainer ID="ctlCustomPageContainer" runat="server" Template="usercontent"></incentive:CustomPageContainer>
        <incentive:Button ID="btnSave" runat="server" Text="<%$ Resources:incentive, Save %>"></incentive:Button>
        <incentive:Anchor ID="lnkBack" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Back %>" /></incentive:Anchor>
    </incentive:FormBody>
</asp:Content>
