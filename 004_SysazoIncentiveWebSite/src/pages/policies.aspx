<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.Policies" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <asp:UpdatePanel ID="ctlUpd1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
    <incentive:FormBody ID="ctlForm" runat="server">
        <incentive:FormBodyItem ID="lblUserGroups" runat="server" Text="User groups">
            <incentive:ListBox ID="lstUserGroups" runat="server" AutoPostBack="true"></incentive:ListBox>
            <asp:LinkButton ID="btnAdd" runat="server" Text="Add group"></asp:LinkButton>
            <asp:LinkButton ID="btnRemove" runat="server" Text="Remove group"></asp:LinkButton>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblPolicies" runat="server" Text="Policies">
            <incentive:CheckBoxList ID="chkPolicies" runat="server"></incentive:CheckBoxList>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnSave" runat="server" Text="<%$ Resources:incentive, Save %>"></incentive:Button>
        <incentive:Anchor ID="btnCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
        <asp:Literal ID="lblHeader" runat="server"></asp:Literal>
        <div id="divClose" runat="server"></div>
        <asp:Localize ID="locClose" runat="server"></asp:Localize>
        <uc:UserPicker ID="ctlUserPicker" runat="server" DisableUserSearch="true"></uc:UserPicker>
    </incentive:FormBody>
</asp:Content>
