<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.BlogWidget" %>
<div class="wc blog">
    <h4 class="title"><a id="lnkBlog" runat="server"></a></h4>
    <ul id="ulPosts" runat="server" class="posts"></ul>
</div>
