<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.EditPermissionPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <asp:UpdatePanel ID="ctlUpd1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
        <incentive:FormBodyItem ID="ctlPermissions" runat="server" Text="Permissions">
            <uc:PermissionEditor ID="ctlPermissionEditor" runat="server"></uc:PermissionEditor>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="ctlApplyOn" runat="server" Text="Apply to">
            <incentive:RadioButton ID="radThisPage" runat="server" GroupName="applyon" Text="This page"></incentive:RadioButton>
            <incentive:RadioButton ID="radThisPageAndSubPages" runat="server" GroupName="applyon" Text="This page and its sub pages"></incentive:RadioButton>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnSave" runat="server" Text="<%$ Resources:incentive, Save %>"></incentive:Button>
        <incentive:Anchor ID="lnkCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    </incentive:FormBody>
</asp:Content>
