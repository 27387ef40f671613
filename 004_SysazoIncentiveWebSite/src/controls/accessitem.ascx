<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.AccessItem" %>
<tr>
    <td id="tdName" runat="server"></td>
    <td><asp:CheckBox ID="chkRead" runat="server" AutoPostBack="true" OnCheckedChanged="CheckedChanged" /></td>
    <td><asp:CheckBox ID="chkModify" runat="server" AutoPostBack="true" OnCheckedChanged="CheckedChanged" /></td>
    <td><asp:CheckBox ID="chkCreate" runat="server" AutoPostBack="true" OnCheckedChanged="CheckedChanged" /></td>
    <td><asp:CheckBox ID="chkDelete" runat="server" AutoPostBack="true" OnCheckedChanged="CheckedChanged" /></td>
    <td><asp:CheckBox ID="chkAdmin" runat="server" AutoPostBack="true" OnCheckedChanged="CheckedChanged" /></td>
</tr>
