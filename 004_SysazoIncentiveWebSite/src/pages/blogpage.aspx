<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.BlogPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <div id="divHeader" runat="server"></div>
    <asp:Localize ID="locH2" runat="server"></asp:Localize>
    <a id="ancRssRecent" runat="server"></a>
    <incentive:Repeater ID="repPostings" runat="server"></incentive:Repeater>
    <asp:HiddenField ID="hdnHitCount" runat="server"></asp:HiddenField>
    <p id="pStatus" runat="server"></p>
    <a id="anchorPrevious" runat="server"></a>
    <asp:Localize ID="locPrevious" runat="server"></asp:Localize>
    <a id="anchorNext" runat="server"></a>
    <asp:Localize ID="locNext" runat="server"></asp:Localize>
    <uc:WidgetSingleFrame ID="ctlFrame" runat="server"></uc:WidgetSingleFrame>
</asp:Content>
