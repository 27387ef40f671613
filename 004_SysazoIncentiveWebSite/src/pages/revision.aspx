<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.Revision" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <asp:Literal ID="lblCreatedDate" runat="server"></asp:Literal>
        <asp:Literal ID="lblCreatedby" runat="server"></asp:Literal>
        <table><tr id="trChangeDescription" runat="server"><td></td></tr></table>
        <asp:Literal ID="lblChangeDescription" runat="server"></asp:Literal>
        <incentive:FormBodyItem ID="lblTitle" runat="server" Text="Title">
            <asp:Label ID="txtTitle" runat="server"></asp:Label>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblSummary" runat="server" Text="Description">
            <asp:Label ID="txtSummary" runat="server"></asp:Label>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblBody" runat="server" Text="Content">
            <asp:Label ID="txtBody" runat="server"></asp:Label>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnRollback" runat="server" Text="<%$ Resources:incentive, RollbackVersion %>"></incentive:Button>
        <incentive:AnchorButton ID="lnkDelete" runat="server" Text="<%$ Resources:incentive, Delete %>"></incentive:AnchorButton>
        <incentive:Anchor ID="lnkCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    </incentive:FormBody>
</asp:Content>
