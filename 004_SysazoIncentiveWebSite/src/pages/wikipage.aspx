<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.WikiPage" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:Menu ID="ctlMenu" runat="server"></incentive:Menu>
    <uc:PageTools ID="ctlTools" runat="server"></uc:PageTools>
    <asp:Literal ID="litTitle" runat="server"></asp:Literal>
    <asp:PlaceHolder ID="divByline" runat="server"></asp:PlaceHolder>
    <uc:Likes ID="ctlLikes" runat="server"></uc:Likes>
    <uc:TagView ID="ctlTags" runat="server"></uc:TagView>
    <a id="commentCount" runat="server"></a>
    <div id="workingcopy" runat="server" visible="false"><a id="draftlink" runat="server">Edit the draft</a></div>
    <div id="desc" runat="server"></div>
    <div id="body" runat="server"></div>
    <div id="functions" runat="server"></div>
    <uc:SubPages ID="ctlSubPages" runat="server"></uc:SubPages>
    <uc:Related ID="ctlRelated" runat="server"></uc:Related>
    <uc:Comments ID="ctlComments" runat="server"></uc:Comments>
    <uc:FileList ID="ctlFiles" runat="server"></uc:FileList>
    <uc:WidgetSingleFrame ID="ctlFrame" runat="server"></uc:WidgetSingleFrame>
</asp:Content>
