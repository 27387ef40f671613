<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.MovePage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <asp:UpdatePanel ID="ctlUpd1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
        <incentive:FormBodyItem ID="lblAction" runat="server" Text="Action">
            <incentive:RadioButton ID="radMove" runat="server" Text="Move" GroupName="action" AutoPostBack="true" OnCheckedChanged="MoveOrCopy_CheckedChanged"></incentive:RadioButton>
            <incentive:RadioButton ID="radCopy" runat="server" Text="Copy" GroupName="action" AutoPostBack="true" OnCheckedChanged="MoveOrCopy_CheckedChanged"></incentive:RadioButton>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblCopySubPages" runat="server" Text="Copy sub pages">
            <incentive:TFSelector ID="ctlCopySubPages" runat="server"></incentive:TFSelector>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblResetAccess" runat="server" Text="Reset access">
            <incentive:TFSelector ID="ctlResetAccess" runat="server"></incentive:TFSelector>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblSelectDestination" runat="server" Text="Destination">
            <incentive:Panel ID="pnlSearch" runat="server"></incentive:Panel>
            <ajax:TextBoxWatermarkExtender ID="wm" runat="server" TargetControlID="txtQuery"></ajax:TextBoxWatermarkExtender>
            <incentive:TextBox ID="txtQuery" runat="server"></incentive:TextBox>
            <incentive:ImageButton ID="btnSearch" runat="server"></incentive:ImageButton>
            <asp:HiddenField ID="hdnHitCount" runat="server"></asp:HiddenField>
            <incentive:Repeater ID="repResult" runat="server"><ItemTemplate><span id="spanRadio" runat="server"></span></ItemTemplate></incentive:Repeater>
            <div id="divNavigation" runat="server"></div>
            <asp:LinkButton ID="lnkPrevious" runat="server" OnClick="Navigate_OnClick" Text="&lt;"></asp:LinkButton>
            <asp:LinkButton ID="lnkNext" runat="server" OnClick="Navigate_OnClick" Text="&gt;"></asp:LinkButton>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnSave" runat="server" Text="<%$ Resources:incentive, Save %>"></incentive:Button>
        <incentive:Anchor ID="lnkCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    </incentive:FormBody>
</asp:Content>
