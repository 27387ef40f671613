<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.PageTools" %>
<%@ Register TagPrefix="uc" TagName="AddWidget" Src="addwidget.ascx" %>
<asp:LinkButton ID="lnkMail" runat="server" style="display:none" />
<a id="rss" runat="server" visible="false" class="rss"></a>
<uc:AddWidget ID="ctlAddWidget" runat="server" />
