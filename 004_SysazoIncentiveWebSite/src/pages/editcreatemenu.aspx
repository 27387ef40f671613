<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.EditCreateMenu" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <asp:UpdatePanel ID="ctlUpd1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
        <incentive:FormBodyItem ID="ctlChildren" runat="server" Text="Allowed page types">
            <asp:CheckBoxList ID="chkTemplate" runat="server"></asp:CheckBoxList>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="ctlButtons" runat="server" Text="Select">
            <asp:LinkButton ID="btnCheckAll" runat="server" Text="Check all"></asp:LinkButton>
            <asp:LinkButton ID="btnUncheckAll" runat="server" Text="Uncheck all"></asp:LinkButton>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="ctlApplyOn" runat="server" Text="Apply to">
            <incentive:RadioButton ID="radThisPage" runat="server" GroupName="applyon" Text="This page"></incentive:RadioButton>
            <incentive:RadioButton ID="radSubPages" runat="server" GroupName="applyon" Text="Sub pages"></incentive:RadioButton>
            <incentive:RadioButton ID="radThisPageAndSubPages" runat="server" GroupName="applyon" Text="This page and its sub pages"></incentive:RadioButton>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnSave" runat="server" Text="<%$ Resources:incentive, Save %>"></incentive:Button>
        <incentive:Anchor ID="btnCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    </incentive:FormBody>
</asp:Content>
