<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Setup._license" MasterPageFile="~/setup/setup.master" %>
<asp:Content ContentPlaceHolderID="contentPlh" runat="server">
    <label>License key</label> <asp:TextBox ID="txtLicense" runat="server"></asp:TextBox>
    <div id="message" runat="server"></div>
</asp:Content>
<asp:Content ContentPlaceHolderID="navigationPlh" runat="server">
    <asp:LinkButton ID="btnNext" runat="server" Text="Next"></asp:LinkButton>
</asp:Content>
