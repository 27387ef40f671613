<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.Slider" %>
<asp:UpdatePanel ID="UpdatePanel1" runat="server">
    <ContentTemplate>
        <asp:TextBox ID="txtSlider" runat="server" />
        <ajax:SliderExtender ID="ctlSlider" runat="server" TargetControlID="txtSlider" BoundControlID="txtBound" />
        <asp:TextBox ID="txtBound" runat="server" AutoPostBack="true" OnTextChanged="txtBound_TextChanged" Columns="4" />
        <asp:TextBox ID="txtMinMax" runat="server" ReadOnly="true" Columns="8" />
    </ContentTemplate>
</asp:UpdatePanel>
