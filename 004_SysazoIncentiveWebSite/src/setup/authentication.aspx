<%@ Page Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Setup._authentication" MasterPageFile="~/setup/setup.master" %>
<asp:Content ContentPlaceHolderID="contentPlh" runat="server">
    <asp:RadioButton ID="radForms" runat="server" Text="Forms authentication (user name and password)" GroupName="mode"></asp:RadioButton>
    <asp:RadioButton ID="radWindows" runat="server" Text="Windows authentication (Active Directory)" GroupName="mode"></asp:RadioButton>
    <label>Administrator user name</label> <asp:TextBox ID="txtUsername" runat="server"></asp:TextBox>
    <div id="msgUsername" runat="server"></div>
    <label>Password</label> <asp:TextBox ID="txtPassword" runat="server" TextMode="Password"></asp:TextBox>
    <div id="msgPassword" runat="server"></div>
    <label>Repeat password</label> <asp:TextBox ID="txtPassword2" runat="server" TextMode="Password"></asp:TextBox>
    <div id="msgPassword2" runat="server" class="error" visible="false"><asp:Localize runat="server" Text="<%$ Resources:incentive, PasswordMismatch %>" /></div>
    <label>Active Directory user name</label> <asp:TextBox ID="txtAdUsername" runat="server"></asp:TextBox>
    <div id="msgAdUsername" runat="server"></div>
    <label>Active Directory password</label> <asp:TextBox ID="txtAdPassword" runat="server" TextMode="Password"></asp:TextBox>
    <div id="msgAdPassword" runat="server"></div>
</asp:Content>
<asp:Content ContentPlaceHolderID="navigationPlh" runat="server">
    <asp:LinkButton ID="btnNext" runat="server" Text="Next"></asp:LinkButton>
</asp:Content>
