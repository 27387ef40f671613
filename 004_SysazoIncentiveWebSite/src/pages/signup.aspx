<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.SignupPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <incentive:FormBodyItem ID="lblFullName" runat="server">
            <incentive:TextBox ID="txtFullName" runat="server"></incentive:TextBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblUserName" runat="server">
            <incentive:TextBox ID="txtUserName" runat="server"></incentive:TextBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblNewPassword" runat="server">
            <incentive:TextBox ID="txtNewPassword" runat="server" TextMode="Password"></incentive:TextBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblRepeatPassword" runat="server">
            <incentive:TextBox ID="txtRepeatPassword" runat="server" TextMode="Password"></incentive:TextBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblEmail" runat="server">
            <incentive:TextBox ID="txtEmail" runat="server"></incentive:TextBox>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnRegister" runat="server" Text="<%$ Resources:incentive, SignUpNewAccount %>"></incentive:Button>
        <incentive:Anchor ID="btnCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    </incentive:FormBody>
</asp:Content>
