<%@ Page Language="C#" AutoEventWireup="false" Inherits="System.Web.UI.Page" MasterPageFile="~/setup/setup.master" %>
<asp:Content ContentPlaceHolderID="contentPlh" runat="server">
</asp:Content>
<asp:Content ContentPlaceHolderID="navigationPlh" runat="server">
    <asp:HyperLink runat="server" NavigateUrl="~/setup/license.aspx" Text="Next"></asp:HyperLink>
</asp:Content>
