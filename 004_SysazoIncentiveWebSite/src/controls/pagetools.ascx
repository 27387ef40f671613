<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.PageTools" %>
<asp:LinkButton ID="lnkMail" runat="server" style="display:none" />
<a id="rss" runat="server" visible="false" class="rss"></a>
