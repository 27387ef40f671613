<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.SignupPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <incentive:FormBodyItem ID="lblFullName" runat="server" Text="Full name">
            <incentive:TextBox ID="txtFullName" runat="server" RequiredFieldText="Please enter your full name."></incentive:TextBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblUserName" runat="server" Text="User name">
            <incentive:TextBox ID="txtUserName" runat="server" RequiredFieldText="Please enter a user name."></incentive:TextBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblNewPassword" runat="server" Text="Password">
            <incentive:TextBox ID="txtNewPassword" runat="server" TextMode="Password" RequiredFieldText="Please enter a password."></incentive:TextBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblRepeatPassword" runat="server" Text="Repeat password">
            <incentive:TextBox ID="txtRepeatPassword" runat="server" TextMode="Password"></incentive:TextBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblEmail" runat="server" Text="E-mail">
            <incentive:TextBox ID="txtEmail" runat="server" RequiredFieldText="Please enter your e-mail address."></incentive:TextBox>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnRegister" runat="server" Text="<%$ Resources:incentive, SignUpNewAccount %>"></incentive:Button>
        <incentive:Anchor ID="btnCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    </incentive:FormBody>
</asp:Content>
