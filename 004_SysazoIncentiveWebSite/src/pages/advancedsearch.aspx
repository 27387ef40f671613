<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Pages.AdvancedSearch" MasterPageFile="~/masterpages/site.master" %>
<asp:Content ContentPlaceHolderID="ctlTopPH" runat="server">
    <incentive:FormBody ID="ctlForm" runat="server">
        <incentive:Panel ID="pnlSearch2" runat="server"></incentive:Panel>
        <incentive:TextBox ID="txtAnd" runat="server"></incentive:TextBox>
        <incentive:TextBox ID="txtExact" runat="server"></incentive:TextBox>
        <incentive:TextBox ID="txtOr" runat="server"></incentive:TextBox>
        <incentive:TextBox ID="txtExclude" runat="server"></incentive:TextBox>
        <incentive:DropDownList ID="drpDate" runat="server"><asp:ListItem Value="">All</asp:ListItem><asp:ListItem Value="1-d">Past day</asp:ListItem><asp:ListItem Value="7-d">Past week</asp:ListItem><asp:ListItem Value="1-m">Past month</asp:ListItem><asp:ListItem Value="3-m">Past 3 months</asp:ListItem><asp:ListItem Value="12-m">Past year</asp:ListItem></incentive:DropDownList>
        <asp:RadioButtonList ID="radType" runat="server" AutoPostBack="true"><asp:ListItem Value="">All</asp:ListItem><asp:ListItem Value="/wiki">Article</asp:ListItem><asp:ListItem Value="/blog">Blog</asp:ListItem><asp:ListItem Value="/file">Files</asp:ListItem></asp:RadioButtonList>
        <incentive:CheckBoxList ID="chkFilter" runat="server"><asp:ListItem Value="A">Article</asp:ListItem><asp:ListItem Value="B">Blog</asp:ListItem><asp:ListItem Value="P">Post</asp:ListItem><asp:ListItem Value="C">Comments</asp:ListItem><asp:ListItem Value="F">Files</asp:ListItem><asp:ListItem Value="U">Users</asp:ListItem></incentive:CheckBoxList>
        <incentive:Button ID="btnSearchHidden" runat="server" Text="<%$ Resources:incentive, Search %>"></incentive:Button>
        <incentive:Button ID="btnSearch" runat="server" Text="<%$ Resources:incentive, Search %>"></incentive:Button>
        <incentive:Anchor ID="btnCancel" runat="server"><asp:Literal runat="server" Text="<%$ Resources:incentive, Cancel %>" /></incentive:Anchor>
    </incentive:FormBody>
</asp:Content>
