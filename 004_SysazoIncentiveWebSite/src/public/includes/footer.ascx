<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.Theme.User.Footer" %>
<div id="footer"></div>
