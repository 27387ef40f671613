<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.RecycleBinPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <asp:UpdatePanel ID="ctlUpdate" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
        <div id="divStatus" runat="server"></div>
        <div id="divResult" runat="server"></div>
        <incentive:Repeater ID="repList" runat="server"><HeaderTemplate><table></HeaderTemplate><ItemTemplate><tr><td><incentive:CheckBox ID="chkItem" runat="server" OnCheckedChanged="chkItem_CheckedChanged" /></td><td id="tdText" runat="server"></td></tr></ItemTemplate><FooterTemplate></table></FooterTemplate></incentive:Repeater>
        <asp:HiddenField ID="hdnHitCounter" runat="server"></asp:HiddenField>
        <uc:NavigationPanel ID="ctlNavPanel" runat="server"></uc:NavigationPanel>
        <incentive:Button ID="btnCancel" runat="server" Text="<%$ Resources:incentive, Cancel %>"></incentive:Button>
        <incentive:AnchorButton ID="btnRestore" runat="server" Text="<%$ Resources:incentive, RestoreSelectedItems %>"></incentive:AnchorButton>
        <incentive:AnchorButton ID="btnDelete" runat="server" Text="<%$ Resources:incentive, Delete %>"></incentive:AnchorButton>
        <incentive:AnchorButton ID="btnDeleteAll" runat="server" Text="Delete all"></incentive:AnchorButton>
    </incentive:FormBody>
</asp:Content>
