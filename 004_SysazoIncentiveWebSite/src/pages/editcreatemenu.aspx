<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.EditCreateMenu" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <asp:UpdatePanel ID="ctlUpd1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
        <incentive:FormBodyItem ID="ctlChildren" runat="server">
            <asp:CheckBoxList ID="chkTemplate" runat="server"></asp:CheckBoxList>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="ctlButtons" runat="server">
            <asp:LinkButton ID="btnCheckAll" runat="server"></asp:LinkButton>
            <asp:LinkButton ID="btnUncheckAll" runat="server"></asp:LinkButton>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="ctlApplyOn" runat="server">
            <incentive:RadioButton ID="radThisPage" runat="server"></incentive:RadioButton>
            <incentive:RadioButton ID="radSubPages" runat="server"></incentive:RadioButton>
            <incentive:RadioButton ID="radThisPageAndSubPages" runat="server"></incentive:RadioButton>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnSave" runat="server" Text="<%$ Resources:incentive, Save %>"></incentive:Button>
        <incentive:Anchor ID="btnCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    </incentive:FormBody>
</asp:Content>
