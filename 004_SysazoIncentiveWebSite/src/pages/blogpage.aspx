<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.BlogPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <div id="divHeader" runat="server"></div>
    <incentive:Menu ID="ctlMenu" runat="server"></incentive:Menu>
    <uc:PageTools ID="ctlTools" runat="server"></uc:PageTools>
    <asp:Localize ID="locH2" runat="server"></asp:Localize>
    <a id="ancRssRecent" runat="server"></a>
    <incentive:Repeater ID="repPostings" runat="server"><ItemTemplate><div><h2><a id="anchorHeading" runat="server"></a></h2><asp:PlaceHolder ID="divByline" runat="server" /><asp:Literal ID="litDesc" runat="server" /><uc:Likes ID="ctlLikes" runat="server" /><a id="anchorCount" runat="server"></a><uc:TagView ID="ctlTags" runat="server" /></div></ItemTemplate></incentive:Repeater>
    <asp:HiddenField ID="hdnHitCount" runat="server"></asp:HiddenField>
    <p id="pStatus" runat="server"></p>
    <a id="anchorPrevious" runat="server">&lt;</a>
    <asp:Localize ID="locPrevious" runat="server"></asp:Localize>
    <a id="anchorNext" runat="server">&gt;</a>
    <asp:Localize ID="locNext" runat="server"></asp:Localize>
    <uc:WidgetSingleFrame ID="ctlFrame" runat="server"></uc:WidgetSingleFrame>
</asp:Content>
