<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.BlogPost" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <div id="divHeader" runat="server"></div>
    <incentive:Menu ID="ctlMenu" runat="server"></incentive:Menu>
    <uc:PageTools ID="ctlTools" runat="server"></uc:PageTools>
    <table id="tblNav" runat="server"></table>
    <a id="anchorPrevious" runat="server"></a>
    <a id="anchorHome" runat="server">Blog home</a>
    <a id="anchorNext" runat="server"></a>
    <asp:UpdatePanel ID="UpdatePanel2" runat="server" UpdateMode="Conditional"><ContentTemplate></ContentTemplate></asp:UpdatePanel>
    <asp:Literal ID="litTitle" runat="server"></asp:Literal>
    <asp:PlaceHolder ID="divByline" runat="server"></asp:PlaceHolder>
    <uc:Likes ID="ctlLikes" runat="server"></uc:Likes>
    <uc:TagView ID="ctlTags" runat="server"></uc:TagView>
    <div id="workingcopy" runat="server" visible="false"><a id="draftlink" runat="server">Edit the draft</a></div>
    <div id="divSummary" runat="server"></div>
    <div id="divContent" runat="server"></div>
    <uc:Comments ID="ctlComments" runat="server"></uc:Comments>
    <uc:LinkBacks ID="ctlLinkBacks" runat="server"></uc:LinkBacks>
    <uc:Related ID="ctlRelated" runat="server"></uc:Related>
    <uc:FileList ID="ctlFiles" runat="server"></uc:FileList>
    <uc:WidgetSingleFrame ID="ctlFrame" runat="server"></uc:WidgetSingleFrame>
    <asp:Literal ID="trackback" runat="server"></asp:Literal>
</asp:Content>
