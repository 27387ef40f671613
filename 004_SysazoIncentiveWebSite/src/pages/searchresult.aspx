<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.SearchResult" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <asp:Panel ID="pnlSearch2" runat="server"></asp:Panel>
    <ajax:TextBoxWatermarkExtender ID="wm" runat="server" TargetControlID="txtQueryResult"></ajax:TextBoxWatermarkExtender>
    <asp:TextBox ID="txtQueryResult" runat="server"></asp:TextBox>
    <asp:ImageButton ID="btnSearchResult" runat="server"></asp:ImageButton>
    <asp:RadioButton ID="radAll" runat="server" GroupName="filter" AutoPostBack="true" OnCheckedChanged="radFilter_CheckedChanged"></asp:RadioButton>
    <asp:RadioButton ID="radWiki" runat="server" GroupName="filter" AutoPostBack="true" OnCheckedChanged="radFilter_CheckedChanged"></asp:RadioButton>
    <asp:RadioButton ID="radBlog" runat="server" GroupName="filter" AutoPostBack="true" OnCheckedChanged="radFilter_CheckedChanged"></asp:RadioButton>
    <asp:RadioButton ID="radFiles" runat="server" GroupName="filter" AutoPostBack="true" OnCheckedChanged="radFilter_CheckedChanged"></asp:RadioButton>
    <asp:RadioButton ID="radParent" runat="server" GroupName="filter" AutoPostBack="true" OnCheckedChanged="radFilter_CheckedChanged"></asp:RadioButton>
    <span id="lblTagTitle" runat="server"></span>
    <uc:TagCloud ID="ctrlTag" runat="server"></uc:TagCloud>
    <div id="divFilter" runat="server"></div>
    <li id="liAll" runat="server"></li>
    <li id="liArticles" runat="server"></li>
    <li id="liBlogs" runat="server"></li>
    <li id="liPosts" runat="server"></li>
    <li id="liComments" runat="server"></li>
    <li id="liFiles" runat="server"></li>
    <li id="liUsers" runat="server"></li>
    <a id="top10" runat="server">10</a>
    <a id="top25" runat="server">25</a>
    <a id="top50" runat="server">50</a>
    <asp:Literal ID="lblResultCount" runat="server"></asp:Literal>
    <a id="lnkPrevTop" runat="server">&lt;</a>
    <a id="lnkNextTop" runat="server">&gt;</a>
    <asp:Literal ID="lblTime" runat="server"></asp:Literal>
    <a id="anchorRSS" runat="server"></a>
    <div id="indexfiles" runat="server"></div>
    <div id="externalindexfiles" runat="server"></div>
    <incentive:Repeater ID="repResult" runat="server"><HeaderTemplate><dl></HeaderTemplate><ItemTemplate><dt id="repDT" runat="server"><a id="repAnchor" runat="server"></a></dt><dd><asp:Literal ID="text" runat="server" /><div id="related" runat="server"></div></dd></ItemTemplate><FooterTemplate></dl></FooterTemplate></incentive:Repeater>
    <incentive:Repeater ID="repExternalIndex" runat="server"><HeaderTemplate><dl></HeaderTemplate><ItemTemplate><dt id="repDT" runat="server"><a id="repAnchor" runat="server"></a></dt></ItemTemplate><FooterTemplate></dl></FooterTemplate></incentive:Repeater>
    <p id="pNotFound" runat="server"></p>
    <p id="pCreateNew" runat="server"></p>
    <a id="btm10" runat="server">10</a>
    <a id="btm25" runat="server">25</a>
    <a id="btm50" runat="server">50</a>
    <asp:Literal ID="lblSpaceInfo2" runat="server"></asp:Literal>
    <a id="lnkPrevBtm" runat="server">&lt;</a>
    <a id="lnkNextBtm" runat="server">&gt;</a>
</asp:Content>
