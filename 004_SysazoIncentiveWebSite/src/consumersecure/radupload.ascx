<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.ConsumerSecure.RadUpload" %>
<telerik:RadUpload ID="RadUpload1" runat="server"></telerik:RadUpload>
