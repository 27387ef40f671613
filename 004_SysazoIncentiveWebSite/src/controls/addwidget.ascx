<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.AddWidget" %>
<div class="addwidget">
    <asp:CheckBoxList ID="chkTabs" runat="server" RepeatLayout="Flow" />
    <asp:Button ID="btnSave" runat="server" Text="<%$ Resources:incentive, Save %>" />
    <incentive:AnchorButton ID="lnkCancel" runat="server" />
</div>
