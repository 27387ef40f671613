<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.EditPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <asp:UpdatePanel ID="ctlUpdStatus" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
    <div id="divStatus" runat="server"></div>
    <uc:BreadCrumb ID="ctlBreadCrumb" runat="server"></uc:BreadCrumb>
    <ajax:TextBoxWatermarkExtender ID="wm" runat="server" TargetControlID="txtName"></ajax:TextBoxWatermarkExtender>
    <asp:TextBox ID="txtName" runat="server"></asp:TextBox>
    <incentive:CustomPageContainer ID="ctlCustomPageContainer" runat="server"></incentive:CustomPageContainer>
    <incentive:ContextMenu ID="ctlContextMenu" runat="server"></incentive:ContextMenu>
    <ajax:TextBoxWatermarkExtender ID="wmTags" runat="server" TargetControlID="txtTags"></ajax:TextBoxWatermarkExtender>
    <asp:TextBox ID="txtTags" runat="server"></asp:TextBox>
    <asp:LinkButton ID="lnkSuggestTags" runat="server"></asp:LinkButton>
    <incentive:Button ID="btnSaveAndPublish" runat="server"></incentive:Button>
    <incentive:Button ID="btnSaveArticle" runat="server"></incentive:Button>
    <incentive:AnchorButton ID="lnkSaveNewWorkingCopy" runat="server"></incentive:AnchorButton>
    <incentive:AnchorButton ID="lnkSaveWorkingCopy" runat="server"></incentive:AnchorButton>
    <incentive:AnchorButton ID="lnkSummary" runat="server"></incentive:AnchorButton>
    <incentive:AnchorButton ID="lnkPublishDate" runat="server"></incentive:AnchorButton>
    <incentive:AnchorButton ID="lnkPreview" runat="server"></incentive:AnchorButton>
    <incentive:Anchor ID="lnkCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    <incentive:ToolbarContainer ID="ctlWorkingCopy" runat="server">
        <incentive:ToolbarLink ID="btnContinue" runat="server"></incentive:ToolbarLink>
        <incentive:ToolbarButton ID="btnRestoreLatest" runat="server"></incentive:ToolbarButton>
        <incentive:ToolbarLink ID="btnCompare" runat="server"></incentive:ToolbarLink>
    </incentive:ToolbarContainer>
    <incentive:ToolbarContainer ID="ctlWorkingCopySave" runat="server">
        <incentive:ToolbarButton ID="btnOverwriteOriginal" runat="server"></incentive:ToolbarButton>
        <incentive:ToolbarLink ID="btnCancelSave" runat="server"></incentive:ToolbarLink>
        <incentive:ToolbarLink ID="btnCompare2" runat="server"></incentive:ToolbarLink>
        <asp:Localize ID="locChangeDesc" runat="server"></asp:Localize>
        <asp:TextBox ID="txtChangeDescription" runat="server"></asp:TextBox>
        <incentive:CheckBox ID="chkMinorChange" runat="server"></incentive:CheckBox>
    </incentive:ToolbarContainer>
    <incentive:Button ID="anchorSave" runat="server" Text="<%$ Resources:incentive, Save %>"></incentive:Button>
    <incentive:Anchor ID="anchorCancelCD" runat="server"></incentive:Anchor>
    <asp:UpdatePanel ID="ctlUpdPreview" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
    <asp:LinkButton ID="lnkClosePreview" runat="server"></asp:LinkButton>
    <div id="divTitle" runat="server"></div>
    <div id="divDescription" runat="server"></div>
    <div id="divBody" runat="server"></div>
    <uc:TagCloud ID="ctrlTagCloud" runat="server"></uc:TagCloud>
    <uc:DatePicker ID="ctlPublishDate" runat="server"></uc:DatePicker>
    <uc:DatePicker ID="ctlExpireDate" runat="server"></uc:DatePicker>
    <asp:TextBox ID="txtSummary" runat="server"></asp:TextBox>
    <asp:Timer ID="ctlTimer" runat="server"></asp:Timer>
    <div id="divProgress" style="display: none"></div>
</asp:Content>
