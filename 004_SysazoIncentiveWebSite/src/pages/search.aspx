<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.Search" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <div id="divSearchContainer" runat="server"></div>
    <asp:Panel ID="pnlSearch" runat="server"></asp:Panel>
    <ajax:TextBoxWatermarkExtender ID="wm" runat="server" TargetControlID="txtQuery"></ajax:TextBoxWatermarkExtender>
    <asp:TextBox ID="txtQuery" runat="server"></asp:TextBox>
    <asp:ImageButton ID="btnSearch" runat="server" OnClick="btnSearch_Click"></asp:ImageButton>
    <asp:RadioButtonList ID="rblSearch" runat="server"><asp:ListItem Value="">All</asp:ListItem><asp:ListItem Value="/wiki">Article</asp:ListItem><asp:ListItem Value="/blog">Blog</asp:ListItem><asp:ListItem Value="/file">Files</asp:ListItem></asp:RadioButtonList>
    <uc:SearchCloud ID="ctlSearchCloud" runat="server"></uc:SearchCloud>
    <uc:WidgetFrame ID="ctlFrame" runat="server"></uc:WidgetFrame>
</asp:Content>
