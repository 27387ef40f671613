<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.GeneralInformationPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <incentive:FormBodyItem ID="lblVersions" runat="server" Text="Versions">
            <incentive:Label ID="txtWebSiteVersion" runat="server"></incentive:Label>
            <incentive:Label ID="txtWebVersion" runat="server"></incentive:Label>
            <incentive:Label ID="txtCoreVersion" runat="server"></incentive:Label>
            <incentive:Label ID="txtDBVersion" runat="server"></incentive:Label>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblLicenseKey" runat="server" Text="License key">
            <incentive:TextBox ID="txtLicenseKey" runat="server"></incentive:TextBox>
            <incentive:CheckBox ID="chkEditLicense" runat="server" Text="Change license key"></incentive:CheckBox>
            <asp:LinkButton ID="anchorUpdateLicense" runat="server" Text="Update license"></asp:LinkButton>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="lblRegisteredTo" runat="server" Text="Registered to">
            <incentive:Label ID="txtRegisteredTo" runat="server"></incentive:Label>
            <incentive:Label ID="txtNumberOfUsers" runat="server"></incentive:Label>
        </incentive:FormBodyItem>
        <incentive:FormBodyItem ID="FormBodyItem1" runat="server" Text="Statistics">
            <incentive:Label ID="txtNumberOfArticles" runat="server"></incentive:Label>
            <incentive:Label ID="txtNumberOfBlogs" runat="server"></incentive:Label>
            <incentive:Label ID="txtNumberOfPostings" runat="server"></incentive:Label>
            <incentive:Label ID="txtNumberOfFiles" runat="server"></incentive:Label>
            <incentive:Label ID="txtNumberOfComments" runat="server"></incentive:Label>
            <incentive:Label ID="txtNumberOfUserCount" runat="server"></incentive:Label>
        </incentive:FormBodyItem>
        <incentive:Button ID="btnCancel" runat="server" Text="<%$ Resources:incentive, Cancel %>"></incentive:Button>
        <incentive:AnchorButton ID="btnRebuild" runat="server" Text="Rebuild search text"></incentive:AnchorButton>
        <incentive:AnchorButton ID="btnClear" runat="server" Text="Clear search words"></incentive:AnchorButton>
    </incentive:FormBody>
    <div id="divProgress" style="display: none"></div>
</asp:Content>
