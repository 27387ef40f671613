<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.Comments" %>
<div class="comments">
    <a name="comments"></a>
    <incentive:Menu ID="menu" runat="server" Type="horizontal" />
    <div id="commentform" class="commentform" style="display:none">
        <asp:TextBox ID="name" runat="server" />
        <asp:TextBox ID="email" runat="server" />
        <asp:TextBox ID="url" runat="server" />
        <asp:TextBox ID="txtDescription" runat="server" TextMode="MultiLine" Rows="5" />
        <asp:LinkButton ID="lnkPostComment" runat="server" Text="<%$ Resources:incentive, AddComment %>" />
        <a id="anchorCancel" runat="server" href="#" onclick="document.getElementById('commentform').style.display='none';return false;"><asp:Localize ID="locCancel" runat="server" Text="<%$ Resources:incentive, Cancel %>" /></a>
    </div>
    <div id="divCommentInfo" runat="server" class="info"><asp:Localize ID="locNoComments" runat="server" Text="<%$ Resources:incentive, NoItemsToDisplay %>" /></div>
    <asp:Literal ID="comments" runat="server" />
    <input type="hidden" id="chal" runat="server" />
    <input type="hidden" id="resp" runat="server" />
    <asp:Literal ID="scri" runat="server" />
</div>
