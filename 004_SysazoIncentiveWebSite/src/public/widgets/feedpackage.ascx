<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.FeedPackageWidget" %>
<div id="divFeed" runat="server" class="wc feedpackage">
    <h4 class="title"></h4>
    <div class="byline"></div>
    <ul class="feeditems"></ul>
    <a href="#" class="more" style="display:none"><asp:Literal runat="server" Text="<%$ Resources:incentive, More %>" /></a>
</div>
