<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.DefaultContent" %>
<incentive:Editor ID="ctlEditor" runat="server" />
