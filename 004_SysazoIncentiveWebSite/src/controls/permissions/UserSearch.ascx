<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.UserSearch" %>
<asp:Panel ID="pnl1" runat="server" DefaultButton="btnSearch">
    <incentive:DropDownList ID="lstType" runat="server" />
    <incentive:TextBox ID="txtSearch" runat="server" />
    <asp:LinkButton ID="btnSearch" runat="server" Text="<%$ Resources:incentive, Search %>" />
</asp:Panel>
<table class="usersearch">
    <tr>
        <td><asp:Localize ID="Localize1" runat="server" /><br /><incentive:ListBox ID="lstAvailableRecords" runat="server" Rows="8" /></td>
        <td><asp:LinkButton ID="btnAdd" runat="server" Text="&raquo;" /><br /><asp:LinkButton ID="btnRemove" runat="server" Text="&laquo;" /></td>
        <td><asp:Localize ID="Localize2" runat="server" /><br /><incentive:ListBox ID="lstSelectedRecords" runat="server" Rows="8" /></td>
    </tr>
</table>
