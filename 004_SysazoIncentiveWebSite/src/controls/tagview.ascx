<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.TagView" %>
<div class="tags">
    <asp:Localize ID="locTags" runat="server" />
    <asp:Repeater ID="repTags" runat="server">
        <ItemTemplate><a id="anchorTag" runat="server"></a></ItemTemplate>
        <SeparatorTemplate>, </SeparatorTemplate>
    </asp:Repeater>
    <incentive:Panel ID="pnl1" runat="server" Visible="false">
        <incentive:TitleTextBox ID="txtTags" runat="server" />
        <asp:LinkButton ID="btnSave" runat="server" Text="<%$ Resources:incentive, Save %>" />
        <asp:LinkButton ID="btnCancel" runat="server" Text="<%$ Resources:incentive, Cancel %>" />
    </incentive:Panel>
    <span id="spanEdit" runat="server"><a id="anchorEdit" runat="server"><asp:Localize ID="locEdit" runat="server" Text="<%$ Resources:incentive, Edit %>" /></a></span>
</div>
