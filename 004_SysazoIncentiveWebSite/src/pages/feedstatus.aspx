<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.FeedStatusPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <asp:UpdatePanel ID="ctlUpd1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
    <incentive:FormBody ID="ctlForm" runat="server">
        <incentive:FormBodyItem ID="lblFilter" runat="server" Text="Filter">
            <asp:Panel ID="ctlP1" runat="server"></asp:Panel>
            <incentive:TextBox ID="txtFilter" runat="server"></incentive:TextBox>
            <asp:LinkButton ID="btnSearch" runat="server" Text="<%$ Resources:incentive, Search %>"></asp:LinkButton>
            <div id="divResult" runat="server"></div>
            <incentive:Repeater ID="repList" runat="server"><ItemTemplate><div><asp:LinkButton ID="lnkFeed" runat="server" OnClick="lnkFeed_Click" CommandArgument='<%# Eval("ID") %>' Text='<%# Eval("Title") %>' /> <%# Eval("FeedUrl") %></div></ItemTemplate></incentive:Repeater>
            <asp:LinkButton ID="lnkFeedPrev" runat="server" Text="&lt;"></asp:LinkButton>
            <asp:LinkButton ID="lnkFeedNext" runat="server" Text="&gt;"></asp:LinkButton>
            <div id="divResultInfo" runat="server"></div>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnCancel" runat="server" Text="<%$ Resources:incentive, Cancel %>"></incentive:Button>
    </incentive:FormBody>
    <incentive:FormBody ID="ctlFeedForm" runat="server">
        <incentive:FormBodyItem ID="lblTitle" runat="server" Text="Title">
            <incentive:TextBox ID="txtTitle" runat="server"></incentive:TextBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblFeedUrl" runat="server" Text="Feed URL">
            <incentive:TextBox ID="txtFeedUrl" runat="server"></incentive:TextBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblEnabled" runat="server" Text="Enabled">
            <incentive:TFSelector ID="chkEnabled" runat="server"></incentive:TFSelector>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblFeedStatus" runat="server" Text="Status">
            <asp:Repeater ID="repStatus" runat="server"><ItemTemplate><div><%# Eval("Updated") %> <%# Eval("Message") %></div></ItemTemplate></asp:Repeater>
            <div id="divStatusInfo" runat="server"></div>
            <asp:LinkButton ID="lnkPrev" runat="server" Text="&lt;"></asp:LinkButton>
            <asp:LinkButton ID="lnkNext" runat="server" Text="&gt;"></asp:LinkButton>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnSave" runat="server" Text="<%$ Resources:incentive, Save %>"></incentive:Button>
        <incentive:AnchorButton ID="btnDelete" runat="server" Text="<%$ Resources:incentive, Delete %>"></incentive:AnchorButton>
        <incentive:AnchorButton ID="btnDeleteFeedItems" runat="server" Text="Delete feed items"></incentive:AnchorButton>
        <incentive:AnchorButton ID="btnReset" runat="server" Text="Reset status"></incentive:AnchorButton>
        <incentive:AnchorButton ID="btnSynchronize" runat="server" Text="Synchronize"></incentive:AnchorButton>
        <incentive:AnchorButton ID="btnBack" runat="server" Text="<%$ Resources:incentive, Back %>"></incentive:AnchorButton>
    </incentive:FormBody>
</asp:Content>
