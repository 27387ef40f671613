<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.ConsumerSecure.RadSpell" %>
<telerik:RadSpell ID="RadSpellChecker1" runat="server"></telerik:RadSpell>
