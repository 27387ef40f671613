<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.RevisionCompare" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <asp:Literal ID="litLeftInfo" runat="server"></asp:Literal>
        <asp:LinkButton ID="lnkRevertLeft" runat="server" Text="Revert to this version" OnCommand="lnkRevert_Command"></asp:LinkButton>
        <asp:Literal ID="lblLeftCreatedDate" runat="server"></asp:Literal>
        <asp:Literal ID="lblLeftCreatedby" runat="server"></asp:Literal>
        <table><tr id="trLeftCD" runat="server"><td></td></tr></table>
        <asp:Literal ID="lblLeftChangeDescription" runat="server"></asp:Literal>
        <asp:Label ID="lblLeftTitle" runat="server"></asp:Label>
        <incentive:FormBodyItem ID="fbiLeftSummary" runat="server" Text="Description">
            <asp:Label ID="lblLeftSummary" runat="server"></asp:Label>
            <asp:Label ID="lblLeftBody" runat="server"></asp:Label>
            <asp:Literal ID="litRightInfo" runat="server"></asp:Literal>
            <asp:LinkButton ID="lnkRevertRight" runat="server" Text="Revert to this version" OnCommand="lnkRevert_Command"></asp:LinkButton>
            <asp:Literal ID="lblRightCreatedDate" runat="server"></asp:Literal>
            <asp:Literal ID="lblRightCreatedby" runat="server"></asp:Literal>
            <table><tr id="trRightCD" runat="server"><td></td></tr></table>
            <asp:Literal ID="lblRightChangeDescription" runat="server"></asp:Literal>
            <asp:Label ID="lblRightTitle" runat="server"></asp:Label>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="fbiRightSummary" runat="server" Text="Description">
            <asp:Label ID="lblRightSummary" runat="server"></asp:Label>
            <asp:Label ID="lblRightBody" runat="server"></asp:Label>
            <incentive:Anchor ID="btnBack" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Back %>" /></incentive:Anchor>
        </incentive:FormBodyItem>
    </incentive:FormBody>
</asp:Content>
