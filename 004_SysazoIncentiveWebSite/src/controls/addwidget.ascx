<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.AddWidget" %>
<div id="divAddWidget" class="addwidget popup" style="display:none">
    <input type="hidden" id="hdnWidgetID" name="hdnWidgetID" />
    <input type="hidden" id="hdnWidgetType" name="hdnWidgetType" />
    <asp:CheckBoxList ID="chkTabs" runat="server" RepeatLayout="Flow" />
    <asp:Button ID="btnSave" runat="server" Text="<%$ Resources:incentive, Save %>" />
    <incentive:AnchorButton ID="lnkCancel" runat="server" Text="<%$ Resources:incentive, Cancel %>" OnClientClick="Global_ClosePopup();return false;" />
</div>
