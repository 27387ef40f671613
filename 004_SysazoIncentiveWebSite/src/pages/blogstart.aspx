<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.BlogStart" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <asp:Localize ID="locHead" runat="server"></asp:Localize>
    <asp:Localize ID="locCreate" runat="server"></asp:Localize>
    <ajax:TextBoxWatermarkExtender ID="wm" runat="server" TargetControlID="txtFilter"></ajax:TextBoxWatermarkExtender>
    <asp:TextBox ID="txtFilter" runat="server" AutoPostBack="true"></asp:TextBox>
    <asp:Localize ID="locOr" runat="server"></asp:Localize>
    <a id="anchorCreate" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Create %>" /></a>
    <asp:LinkButton ID="lnkPrevMost" runat="server" OnCommand="MostViewed_OnCommand" Text="&lt;"></asp:LinkButton>
    <asp:LinkButton ID="lnkNextMost" runat="server" OnCommand="MostViewed_OnCommand" Text="&gt;"></asp:LinkButton>
    <incentive:Repeater ID="repMostViewed" runat="server"><ItemTemplate><div><img id="imgPhoto" runat="server" alt="" /><h3><a id="anchorTitle" runat="server"></a></h3><asp:Literal ID="litByline" runat="server" /><p id="pDesc" runat="server"></p><uc:TagView ID="ctlTagView" runat="server" /><asp:Literal ID="litComments" runat="server" /></div></ItemTemplate></incentive:Repeater>
    <asp:HiddenField ID="hdnMostViewedCount" runat="server"></asp:HiddenField>
    <a id="anchorRSS" runat="server">RSS</a>
    <asp:LinkButton ID="lnkPrevRecent" runat="server" OnCommand="Recent_OnCommand" Text="&lt;"></asp:LinkButton>
    <asp:LinkButton ID="lnkNextRecent" runat="server" OnCommand="Recent_OnCommand" Text="&gt;"></asp:LinkButton>
    <incentive:Repeater ID="repRecent" runat="server"><ItemTemplate><div><img id="imgPhoto" runat="server" alt="" /><h3><a id="anchorTitle" runat="server"></a></h3><asp:Literal ID="litByline" runat="server" /><p id="pDesc" runat="server"></p><uc:TagView ID="ctlTagView" runat="server" /><asp:Literal ID="litComments" runat="server" /></div></ItemTemplate></incentive:Repeater>
    <asp:HiddenField ID="hdnRecentCount" runat="server"></asp:HiddenField>
    <div id="divMyBlogs" runat="server"></div>
    <asp:Repeater ID="repMyBlogs" runat="server"><HeaderTemplate><ul></HeaderTemplate><ItemTemplate><li><a href='<%# Eval("Url") %>'><%# Eval("Title") %></a></li></ItemTemplate><FooterTemplate></ul></FooterTemplate></asp:Repeater>
    <uc:TagCloud ID="ctrlTagCloud" runat="server"></uc:TagCloud>
    <asp:Localize ID="locLatestComments" runat="server"></asp:Localize>
    <a id="anchorCommentsRSS" runat="server">Comments RSS</a>
    <incentive:Repeater ID="repComments" runat="server"><ItemTemplate><div><a id="anchorTitle" runat="server"></a> <asp:Literal ID="litByline" runat="server" /></div></ItemTemplate></incentive:Repeater>
    <asp:HiddenField ID="hdnCommentsCount" runat="server"></asp:HiddenField>
    <asp:LinkButton ID="lnkPrevComments" runat="server" OnCommand="Comments_OnCommand" Text="&lt;"></asp:LinkButton>
    <asp:LinkButton ID="lnkNextComments" runat="server" OnCommand="Comments_OnCommand" Text="&gt;"></asp:LinkButton>
</asp:Content>
