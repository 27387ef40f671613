<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.RegistrationPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <div id="divUserExceeded" runat="server"></div>
        <incentive:FormBodyItem ID="lblLicenseKey" runat="server">
            <incentive:TextBox ID="txtLicenseKey" runat="server"></incentive:TextBox>
        </incentive:FormBodyItem>
        <incentive:ButtonContainer ID="lblButtons" runat="server">
            <incentive:Button ID="btnSave" runat="server" Text="<%$ Resources:incentive, Save %>"></incentive:Button>
        </incentive:ButtonContainer>
    </incentive:FormBody>
</asp:Content>
