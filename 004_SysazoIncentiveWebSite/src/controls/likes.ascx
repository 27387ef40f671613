<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.Likes" %>
<asp:LinkButton ID="btnlike" runat="server" OnClick="Like_Click" />
