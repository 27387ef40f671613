<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.BlogStart" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <asp:Localize ID="locHead" runat="server"></asp:Localize>
    <asp:Localize ID="locCreate" runat="server"></asp:Localize>
    <ajax:TextBoxWatermarkExtender ID="wm" runat="server" TargetControlID="txtFilter"></ajax:TextBoxWatermarkExtender>
    <asp:TextBox ID="txtFilter" runat="server"></asp:TextBox>
    <asp:Localize ID="locOr" runat="server"></asp:Localize>
    <a id="anchorCreate" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Create %>" /></a>
    <asp:LinkButton ID="lnkPrevMost" runat="server"></asp:LinkButton>
    <asp:LinkButton ID="lnkNextMost" runat="server"></asp:LinkButton>
    <incentive:Repeater ID="repMostViewed" runat="server"></incentive:Repeater>
    <asp:HiddenField ID="hdnMostViewedCount" runat="server"></asp:HiddenField>
    <a id="anchorRSS" runat="server"></a>
    <asp:LinkButton ID="lnkPrevRecent" runat="server"></asp:LinkButton>
    <asp:LinkButton ID="lnkNextRecent" runat="server"></asp:LinkButton>
    <incentive:Repeater ID="repRecent" runat="server"></incentive:Repeater>
    <asp:HiddenField ID="hdnRecentCount" runat="server"></asp:HiddenField>
    <div id="divMyBlogs" runat="server"></div>
    <asp:Repeater ID="repMyBlogs" runat="server"></asp:Repeater>
    <uc:TagCloud ID="ctrlTagCloud" runat="server"></uc:TagCloud>
    <asp:Localize ID="locLatestComments" runat="server"></asp:Localize>
    <a id="anchorCommentsRSS" runat="server"></a>
    <incentive:Repeater ID="repComments" runat="server"></incentive:Repeater>
    <asp:HiddenField ID="hdnCommentsCount" runat="server"></asp:HiddenField>
    <asp:LinkButton ID="lnkPrevComments" runat="server"></asp:LinkButton>
    <asp:LinkButton ID="lnkNextComments" runat="server"></asp:LinkButton>
</asp:Content>
