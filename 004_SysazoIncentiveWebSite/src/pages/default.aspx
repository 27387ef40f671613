<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.UserPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <asp:UpdatePanel ID="ctlUpd1" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
    <asp:Image ID="imgProfile" runat="server"></asp:Image>
    <a id="anchorEdit" runat="server">Edit profile</a>
    <asp:Literal ID="lblTitle" runat="server"></asp:Literal>
    <uc:TagView ID="ctlTags" runat="server"></uc:TagView>
    <a id="anchorMailto" runat="server"></a>
    <uc:Likes ID="ctlLikes" runat="server"></uc:Likes>
    <asp:Literal ID="lblStatus" runat="server"></asp:Literal>
    <asp:Panel ID="pnlStatus" runat="server"></asp:Panel>
    <asp:TextBox ID="txtStatus" runat="server"></asp:TextBox>
    <asp:LinkButton ID="lnkSaveStatus" runat="server" Text="Save status"></asp:LinkButton>
    <asp:Literal ID="lblLatestLogin" runat="server"></asp:Literal>
    <asp:Literal ID="lblDescription" runat="server"></asp:Literal>
    <div id="divBody" runat="server"></div>
    <div id="divNotes" runat="server"></div>
    <incentive:Editor ID="txtNotes" runat="server"></incentive:Editor>
    <asp:LinkButton ID="lnkSaveNote" runat="server" Text="Save note"></asp:LinkButton>
    <uc:Comments ID="ctlComments" runat="server"></uc:Comments>
    <uc:WidgetSingleFrame ID="ctlFrame" runat="server"></uc:WidgetSingleFrame>
</asp:Content>
