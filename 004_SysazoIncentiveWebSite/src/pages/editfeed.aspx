<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.EditFeed" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <incentive:FormBodyItem ID="lblFilter" runat="server">
            <asp:TextBox ID="txtTitle" runat="server"></asp:TextBox>
            <asp:TextBox ID="txtSummary" runat="server"></asp:TextBox>
            <asp:TextBox ID="txtTags" runat="server"></asp:TextBox>
            <asp:TextBox ID="txtFilter" runat="server"></asp:TextBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="FormBodyItem1" runat="server">
            <incentive:Repeater ID="rptFeeds" runat="server"></incentive:Repeater>
            <div id="divNoFeeds" runat="server"></div>
            <asp:TextBox ID="txtSearch" runat="server"></asp:TextBox>
            <asp:ImageButton ID="btnSearch" runat="server"></asp:ImageButton>
            <ajax:TextBoxWatermarkExtender ID="wmSearch" runat="server" TargetControlID="txtSearch"></ajax:TextBoxWatermarkExtender>
            <asp:Repeater ID="rptSources" runat="server"></asp:Repeater>
            <div id="divNoSources" runat="server"></div>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnSave" runat="server" Text="<%$ Resources:incentive, Save %>"></incentive:Button>
        <incentive:AnchorButton ID="lnkDelete" runat="server" Text="<%$ Resources:incentive, Delete %>"></incentive:AnchorButton>
        <incentive:AnchorButton ID="lnkCancel" runat="server" Text="<%$ Resources:incentive, Cancel %>"></incentive:AnchorButton>
    </incentive:FormBody>
</asp:Content>
