Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Content = Sysazo.Incentive.Model.Content
Imports Sysazo.Incentive.Web.Helper

Namespace UI.Controls
    ''' <summary>
    ''' The default blog template (~/public/blogtemplates/default.ascx), shown on the blog and on its
    ''' posts: links to write a post, edit the post shown and edit the blog, each to those allowed.
    ''' </summary>
    Public Class BlogTemplate
        Inherits UserControlBase

        Protected WithEvents anchorNewPost As HtmlAnchor
        Protected WithEvents anchorEditPost As HtmlAnchor
        Protected WithEvents anchorEditBlog As HtmlAnchor

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            Dim objBlog As Content = CurrentContent
            If objBlog.Type = ContentType.Post Then objBlog = CurrentContent.Parent

            anchorNewPost.HRef = String.Format("{0}pages/editpage.aspx?id={1}&action=add", PathHelper.RootUrl(), objBlog.Slug)
            anchorNewPost.Visible = ContentManager.HasAccess(objBlog.ID, AccessMask.Create)
            anchorEditPost.HRef = String.Format("{0}pages/editpage.aspx?id={1}&action=edit", PathHelper.RootUrl(), CurrentContent.Slug)
            anchorEditPost.Visible = CurrentContent.Type = ContentType.Post AndAlso ContentManager.HasAccess(CurrentContent.ID, AccessMask.Write)
            anchorEditBlog.HRef = String.Format("{0}pages/editblog.aspx?id={1}&action=edit", PathHelper.RootUrl(), objBlog.Slug)
            anchorEditBlog.Visible = ContentManager.HasAccess(objBlog.ID, AccessMask.Administer)
        End Sub
    End Class
End Namespace
