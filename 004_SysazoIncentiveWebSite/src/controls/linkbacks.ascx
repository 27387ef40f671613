<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.LinkBacks" %>
<div class="linkbacks">
    <incentive:Menu ID="menu" runat="server" Type="horizontal" />
    <incentive:Repeater ID="repItems" runat="server">
        <HeaderTemplate><ul></HeaderTemplate>
        <ItemTemplate><li><a id="anchorLink" runat="server"></a><div id="divByline" runat="server" class="byline"></div></li></ItemTemplate>
        <FooterTemplate></ul></FooterTemplate>
    </incentive:Repeater>
</div>
