<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.DatePicker" %>
<asp:UpdatePanel ID="ctlUpd2" runat="server">
    <ContentTemplate>
        <span id="spanStatus" runat="server" class="status"></span>
        <asp:LinkButton ID="btnReset" runat="server" Text="x" />
        <incentive:Calendar ID="ctlCalendar" runat="server" />
        <asp:TextBox ID="txtTime" runat="server" AutoPostBack="true" Columns="5" />
        <ajax:MaskedEditExtender ID="ctlEditExtender" runat="server" TargetControlID="txtTime" Mask="99:99" MaskType="Time" />
        <ajax:MaskedEditValidator ID="ctlEditValidator" runat="server" ControlExtender="ctlEditExtender" ControlToValidate="txtTime" IsValidEmpty="true" />
    </ContentTemplate>
</asp:UpdatePanel>
