<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.LoginPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <incentive:FormBodyItem ID="lblUserName" runat="server" Text="User name">
            <incentive:TextBox ID="txtUserName" runat="server" RequiredFieldText="Please enter your user name."></incentive:TextBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblPassword" runat="server" Text="Password">
            <incentive:TextBox ID="txtPassword" runat="server" TextMode="Password" RequiredFieldText="Please enter your password."></incentive:TextBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblLanguage" runat="server" Text="Language">
            <incentive:DropDownList ID="lstLanguage" runat="server"></incentive:DropDownList>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblRememberMe" runat="server" Text="Remember me">
            <incentive:TFSelector ID="ctlRememberMe" runat="server"></incentive:TFSelector>
            <div id="divLoginFailed" runat="server"></div>
            <asp:Button ID="btnLoginHidden" runat="server" style="display:none" Text="<%$ Resources:incentive, Login %>"></asp:Button>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnLogin" runat="server" Text="<%$ Resources:incentive, Login %>"></incentive:Button>
        <incentive:Anchor ID="btnForgotPassword" runat="server">Forgot your password?</incentive:Anchor>
        <incentive:Anchor ID="btnSignup" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, SignUpNewAccount %>" /></incentive:Anchor>
        <incentive:Anchor ID="btnCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    </incentive:FormBody>
</asp:Content>
