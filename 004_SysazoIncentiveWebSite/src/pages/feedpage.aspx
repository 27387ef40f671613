<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.FeedPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <asp:ScriptManagerProxy ID="ctlSMP" runat="server"><Scripts><asp:ScriptReference Path="~/controls/scripts/feeds.js" /></Scripts></asp:ScriptManagerProxy>
    <incentive:Menu ID="ctlMenu" runat="server"></incentive:Menu>
    <uc:PageTools ID="ctlPageTools" runat="server"></uc:PageTools>
    <asp:Literal ID="litTitle" runat="server"></asp:Literal>
    <asp:PlaceHolder ID="divByline" runat="server"></asp:PlaceHolder>
    <uc:TagView ID="ctlTags" runat="server"></uc:TagView>
    <uc:Sources ID="ctlSources" runat="server"></uc:Sources>
    <p id="pSummary" runat="server"></p>
    <incentive:Repeater ID="repFeedItems" runat="server"><ItemTemplate><div><a id="anchorLink" runat="server"><h3 id="h3Title" runat="server"></h3></a><asp:PlaceHolder ID="divByline" runat="server" /><div id="divSummary" runat="server"></div><uc:Likes ID="btnLikeFeedItem" runat="server" ItemType="FeedItem" /></div></ItemTemplate></incentive:Repeater>
    <asp:HiddenField ID="hdnHitCount" runat="server"></asp:HiddenField>
    <div id="divNoResult" runat="server"></div>
    <div id="divPager" runat="server"></div>
    <asp:Literal ID="lblResultCount" runat="server"></asp:Literal>
    <asp:LinkButton ID="lnkPrev" runat="server" OnCommand="lnkFeedsPageing_Command" Text="&lt;"></asp:LinkButton>
    <asp:LinkButton ID="lnkNext" runat="server" OnCommand="lnkFeedsPageing_Command" Text="&gt;"></asp:LinkButton>
</asp:Content>
