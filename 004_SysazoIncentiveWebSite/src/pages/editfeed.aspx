<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.EditFeed" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <incentive:FormBodyItem ID="lblFilter" runat="server" Text="Title, description, tags and filter">
            <asp:TextBox ID="txtTitle" runat="server"></asp:TextBox>
            <asp:TextBox ID="txtSummary" runat="server"></asp:TextBox>
            <asp:TextBox ID="txtTags" runat="server"></asp:TextBox>
            <asp:TextBox ID="txtFilter" runat="server"></asp:TextBox>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="FormBodyItem1" runat="server" Text="Feeds">
            <incentive:Repeater ID="rptFeeds" runat="server"><ItemTemplate><div><incentive:Label ID="lblTitle" runat="server" /> <a id="lnkFeed" runat="server"></a> <incentive:TextBox ID="txtFilter" runat="server" OnTextChanged="txtFilter_TextChanged" /> <incentive:ImageButton ID="btnDelete" runat="server" OnCommand="RemoveFeed_Command" /></div></ItemTemplate></incentive:Repeater>
            <div id="divNoFeeds" runat="server"></div>
            <asp:TextBox ID="txtSearch" runat="server"></asp:TextBox>
            <asp:ImageButton ID="btnSearch" runat="server"></asp:ImageButton>
            <ajax:TextBoxWatermarkExtender ID="wmSearch" runat="server" TargetControlID="txtSearch"></ajax:TextBoxWatermarkExtender>
            <asp:Repeater ID="rptSources" runat="server"><HeaderTemplate><div id="litHeadline" runat="server"></div></HeaderTemplate><ItemTemplate><div><incentive:Label ID="lblTitle" runat="server" /> <a id="lnkFeed" runat="server"></a> <incentive:ImageButton ID="btnAdd" runat="server" OnCommand="AddFeed_Command" /></div></ItemTemplate></asp:Repeater>
            <div id="divNoSources" runat="server"></div>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnSave" runat="server" Text="<%$ Resources:incentive, Save %>"></incentive:Button>
        <incentive:AnchorButton ID="lnkDelete" runat="server" Text="<%$ Resources:incentive, Delete %>"></incentive:AnchorButton>
        <incentive:AnchorButton ID="lnkCancel" runat="server" Text="<%$ Resources:incentive, Cancel %>"></incentive:AnchorButton>
    </incentive:FormBody>
</asp:Content>
