<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.TagCloud" %>
<div class="tagcloud">
    <asp:Repeater ID="repTags" runat="server">
        <ItemTemplate><asp:LinkButton ID="lnkTag" runat="server" OnClick="lnkTagCloud_Click" /> </ItemTemplate>
    </asp:Repeater>
    <asp:Repeater ID="repTagsAnchor" runat="server">
        <ItemTemplate><a id="anchorTag" runat="server"></a> </ItemTemplate>
    </asp:Repeater>
    <div id="divTagInfo" runat="server" class="info"></div>
</div>
