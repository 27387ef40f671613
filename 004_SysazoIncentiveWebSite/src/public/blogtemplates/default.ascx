<%@ Control Language="C#" AutoEventWireup="false" Inherits="Sysazo.Incentive.Web.Site.UI.Controls.BlogTemplate" %>
<div class="blogheader">
    <a id="anchorNewPost" runat="server">Write a post</a>
    <a id="anchorEditPost" runat="server">Edit this post</a>
    <a id="anchorEditBlog" runat="server">Edit the blog</a>
</div>
