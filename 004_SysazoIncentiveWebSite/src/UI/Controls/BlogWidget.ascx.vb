Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Content = Sysazo.Incentive.Model.Content
Imports SortDirection = Sysazo.Incentive.Model.SortDirection

Namespace UI.Controls

    ''' <summary>
    ''' The blog widget (widgets.xml "blog", public/widgets/blog.ascx) that "Add blog to my page" of
    ''' PageTools adds: the title of the blog whose slug the widget's configuration holds ("slug") and
    ''' its latest posts that the current user may read, each a link to the post.
    ''' </summary>
    Public Class BlogWidget
        Inherits WidgetControlBase

        Private Const m_intPageSize As Integer = 10

        Protected WithEvents lnkBlog As HtmlAnchor
        Protected WithEvents ulPosts As HtmlGenericControl

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            Dim objBlog As Content = ContentManager.Get(WidgetConfiguration("slug"))
            If objBlog Is Nothing Then Return
            lnkBlog.InnerText = objBlog.Title
            lnkBlog.HRef = objBlog.Url

            Dim q As New Query With {.ParentID = objBlog.ID, .ContentType = ContentType.Post, .Deep = False, .PageSize = m_intPageSize, .AddSearchTerm = False}
            q.SortItems.Add(New SortItem(SortColumn.Created, SortDirection.Descending))
            For Each objPost As Content In ContentManager.Search(q)
                Dim liPost As New HtmlGenericControl("li")
                liPost.Controls.Add(New HtmlAnchor With {.HRef = objPost.Url, .InnerText = objPost.Title})
                ulPosts.Controls.Add(liPost)
            Next
        End Sub

    End Class
End Namespace
