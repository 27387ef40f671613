<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.UserPicker" %>
<div id="divSearchContainer" class="popup" style="display:none">
    <asp:Panel ID="ctlQ" runat="server" DefaultButton="lnkSearch">
        <incentive:TitleTextBox ID="txtQuery" runat="server" />
        <asp:LinkButton ID="lnkSearch" runat="server" Text="<%$ Resources:incentive, Search %>" />
    </asp:Panel>
    <asp:ListBox ID="lstResult" runat="server" Rows="8" />
    <asp:LinkButton ID="lnkAdd" runat="server" Text="&raquo;" />
    <asp:LinkButton ID="lnkRemove" runat="server" Text="&laquo;" />
    <asp:ListBox ID="lstUsersToAdd" runat="server" Rows="8" />
    <div class="buttons">
        <asp:LinkButton ID="lnkOK" runat="server" Text="OK" />
        <a id="anchorCancel" runat="server" href="#" onclick="document.getElementById('divSearchContainer').style.display='none';return false;"><asp:Localize ID="locCancel" runat="server" Text="<%$ Resources:incentive, Cancel %>" /></a>
    </div>
</div>
