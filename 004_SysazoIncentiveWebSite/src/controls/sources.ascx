<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.Sources" %>
<asp:Repeater ID="rptSources" runat="server">
    <HeaderTemplate><ul class="sources"></HeaderTemplate>
    <ItemTemplate><li><a id="lnkSource" runat="server"></a></li></ItemTemplate>
    <FooterTemplate></ul></FooterTemplate>
</asp:Repeater>
