<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.NavigationPanel" %>
<div id="divContainer" runat="server">
    <asp:LinkButton ID="anchorPrevious" runat="server" OnClick="Anchor_Click" Text="&laquo;" />
    <asp:LinkButton ID="anchorNext" runat="server" OnClick="Anchor_Click" Text="&raquo;" />
</div>
