<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.BreadCrumb" %>
<div class="breadcrumb">
    <asp:Localize ID="lblYouAreHere" runat="server" />
    <asp:Repeater ID="repBredcrumb" runat="server">
        <ItemTemplate><a id="anchorItem" runat="server"></a><asp:Literal ID="litText" runat="server" Visible="false" /></ItemTemplate>
        <SeparatorTemplate> / </SeparatorTemplate>
    </asp:Repeater>
</div>
