<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.UserContentPublic" %>
<asp:Literal ID="litBody" runat="server" />
