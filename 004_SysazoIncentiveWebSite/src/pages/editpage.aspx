<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.EditPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <asp:UpdatePanel ID="ctlUpdStatus" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
    <div id="divStatus" runat="server"></div>
    <uc:BreadCrumb ID="ctlBreadCrumb" runat="server"></uc:BreadCrumb>
    <ajax:TextBoxWatermarkExtender ID="wm" runat="server" TargetControlID="txtName"></ajax:TextBoxWatermarkExtender>
    <incentive:TextBox ID="txtName" runat="server" RequiredFieldText="Please enter a title."></incentive:TextBox>
    <incentive:CustomPageContainer ID="ctlCustomPageContainer" runat="server"></incentive:CustomPageContainer>
    <incentive:ContextMenu ID="ctlContextMenu" runat="server"></incentive:ContextMenu>
    <ajax:TextBoxWatermarkExtender ID="wmTags" runat="server" TargetControlID="txtTags"></ajax:TextBoxWatermarkExtender>
    <label>Tags</label> <asp:TextBox ID="txtTags" runat="server"></asp:TextBox>
    <asp:LinkButton ID="lnkSuggestTags" runat="server"></asp:LinkButton>
    <incentive:Button ID="btnSaveAndPublish" runat="server" Text="Save and publish"></incentive:Button>
    <incentive:Button ID="btnSaveArticle" runat="server" Text="Save"></incentive:Button>
    <incentive:AnchorButton ID="lnkSaveNewWorkingCopy" runat="server" Text="Save as draft"></incentive:AnchorButton>
    <incentive:AnchorButton ID="lnkSaveWorkingCopy" runat="server" Text="Save working copy"></incentive:AnchorButton>
    <incentive:AnchorButton ID="lnkSummary" runat="server" Text="Description"></incentive:AnchorButton>
    <incentive:AnchorButton ID="lnkPublishDate" runat="server" Text="Publish date"></incentive:AnchorButton>
    <incentive:AnchorButton ID="lnkPreview" runat="server" Text="Preview"></incentive:AnchorButton>
    <incentive:Anchor ID="lnkCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    <incentive:ToolbarContainer ID="ctlWorkingCopy" runat="server">
        <incentive:ToolbarLink ID="btnContinue" runat="server" Text="Continue with the working copy" OnClientClick="Global_ClosePopup();return false;"></incentive:ToolbarLink>
        <incentive:ToolbarButton ID="btnRestoreLatest" runat="server" Text="Discard the working copy"></incentive:ToolbarButton>
        <incentive:ToolbarLink ID="btnCompare" runat="server" Text="Compare versions"></incentive:ToolbarLink>
    </incentive:ToolbarContainer>
    <incentive:ToolbarContainer ID="ctlWorkingCopySave" runat="server">
        <incentive:ToolbarButton ID="btnOverwriteOriginal" runat="server" Text="Overwrite the original"></incentive:ToolbarButton>
        <incentive:ToolbarLink ID="btnCancelSave" runat="server" Text="Cancel" OnClientClick="Global_ClosePopup();return false;"></incentive:ToolbarLink>
        <incentive:ToolbarLink ID="btnCompare2" runat="server" Text="Compare versions"></incentive:ToolbarLink>
    </incentive:ToolbarContainer>
    <div id="divChangeDescription" class="popup" style="display:none">
        <asp:Localize ID="locChangeDesc" runat="server" Text="Describe your change"></asp:Localize>
        <asp:TextBox ID="txtChangeDescription" runat="server"></asp:TextBox>
        <incentive:CheckBox ID="chkMinorChange" runat="server" Text="Minor change (send no notification)"></incentive:CheckBox>
        <incentive:Button ID="anchorSave" runat="server" UseSubmitBehavior="false" Text="<%$ Resources:incentive, Save %>"></incentive:Button>
        <incentive:Anchor ID="anchorCancelCD" runat="server" href="#" onclick="Global_ClosePopup();return false;">Cancel</incentive:Anchor>
    </div>
    <div id="divPreviewContainer" class="popup" style="display:none">
        <asp:UpdatePanel ID="ctlUpdPreview" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
        <asp:LinkButton ID="lnkClosePreview" runat="server" Text="Close" OnClientClick="Global_ClosePopup();return false;"></asp:LinkButton>
        <div id="divTitle" runat="server"></div>
        <div id="divDescription" runat="server"></div>
        <div id="divBody" runat="server"></div>
    </div>
    <uc:TagCloud ID="ctrlTagCloud" runat="server"></uc:TagCloud>
    <div id="divPublishDate" class="popup" style="display:none">
        <label>Publish from</label> <uc:DatePicker ID="ctlPublishDate" runat="server"></uc:DatePicker>
        <label>Publish until</label> <uc:DatePicker ID="ctlExpireDate" runat="server"></uc:DatePicker>
        <a href="#" onclick="Global_ClosePopup();return false;">Close</a>
    </div>
    <div id="divSummary" class="popup" style="display:none">
        <label>Description</label> <asp:TextBox ID="txtSummary" runat="server"></asp:TextBox>
        <a href="#" onclick="Global_ClosePopup();return false;">Close</a>
    </div>
    <asp:Timer ID="ctlTimer" runat="server"></asp:Timer>
    <div id="divProgress" style="display: none"></div>
</asp:Content>
