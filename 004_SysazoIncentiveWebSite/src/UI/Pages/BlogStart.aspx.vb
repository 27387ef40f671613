' Builds the blog start page: it sets up the master page, the create and RSS links, a tag cloud,
' three paged lists (recent posts, the most viewed posts of the last 30 days, and the latest blog
' comments) and the current user's own blogs. On every request, OnInit loads each paged list at
' page 0. Each list keeps its total item count in a hidden field, and that count is fed back into
' the next query as Count. Its previous and next links carry the target page index as a command
' argument, which the OnCommand handlers parse and pass back to the matching Load method. The
' ItemDataBound handlers fill each repeater row's controls from its Content item.
#Region " Using "


Imports System.Collections.Generic
Imports System.Linq
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Collections
Imports Sysazo.Incentive.Model
Imports Content = Sysazo.Incentive.Model.Content
Imports SortDirection = Sysazo.Incentive.Model.SortDirection
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Extensions
Imports Sysazo.Incentive.Web.Site.UI.MasterPages
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports System.Web.UI.WebControls

Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports Sysazo.Incentive.Configuration

#End Region

Namespace UI.Pages

    Partial Public Class BlogStart
        Inherits PageBase

#Region " Declarations "
        Private m_intMin As Integer = Integer.MaxValue
        Private m_intMax As Integer
        Private m_intDistribution As Double
        ''' <summary>
        ''' Page sizes for the three paged lists. Each Load method uses the same value for the query
        ''' and for its repeater, so each page holds 5 recent posts, 1 most viewed post or 5
        ''' comments.
        ''' </summary>
        Private m_intRecentNB As Integer = 5
        Private m_intMostViewed As Integer = 1
        Private m_intComments As Integer = 5
#End Region

#Region " Protected Events "

        ''' <summary>
        ''' Master page properties are set in PreInit so they are in place before the master
        ''' renders. The CType throws InvalidCastException if the page runs under any master other
        ''' than MasterPages.site.
        ''' </summary>
        Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
            MyBase.OnPreInit(e)
            With CType(Me.Master, MasterPages.site)
                .SelectedMenu = "blog"
                .BodyCssClass = "blogspace"
                .HelpID = "blogstart"
            End With
        End Sub

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)

            With anchorCreate
                .HRef = String.Format("{0}pages/editblog.aspx?action=add", PathHelper.RootUrl)
                .Visible = PolicyManager.HasPolicy("createblog")
            End With

            anchorRSS.HRef = String.Format("{0}blog/rss", IncentiveConfiguration.Current.RootUrl)

            anchorCommentsRSS.HRef = String.Format("{0}blog/comments/rss", IncentiveConfiguration.Current.RootUrl)

            ' The head RSS links reuse the anchors' hrefs, so the feed links in the page head
            ' always match the visible RSS links.
            Web.Helper.ContentHelper.AddRssLink(Page, anchorRSS.HRef, Web.Site.Resources.incentive.RecentBlogPostings)
            Web.Helper.ContentHelper.AddRssLink(Page, anchorCommentsRSS.HRef, Web.Site.Resources.incentive.LatestComments)

            locOr.Visible = PolicyManager.HasPolicy("createblog")

            ' BlogStartText is a format string whose {0} receives the absolute browseblogs URL.
            locHead.Text = String.Format(Web.Site.Resources.incentive.BlogStartText, PathHelper.RootUrl & "browseblogs")

            LoadTags()

            ' Every list is bound at its first page here. On a postback, a prev/next command event
            ' comes later and rebinds just that one list at the requested page.
            LoadRecentBlogs(0)

            LoadMostViewed(0)

            LoadLatestComments(0)

            LoadMyBlogs()

            Web.Helper.ContentHelper.SetMetaInformation(Page, Nothing, Web.Site.Resources.incentive.BlogSpace, Nothing)
        End Sub

#End Region

#Region " Private Methods "

        Private Sub LoadTags()
            ' Fetches up to 50 tags used on posts, ordered by popularity, for the tag cloud.
            Dim lstTags As IList(Of Tag) = TagManager.GetTagCloud(Nothing, 50, Model.TagSortOrder.Popularity, Model.ContentType.Post)
            With ctrlTagCloud
                .UseAnchor = True
                .LinkRootUrl = String.Format("{0}blog/tag/", PathHelper.RootUrl)
                .LoadTags(lstTags)
            End With
        End Sub

        ''' <summary>
        ''' Queries posts newest-modified first, one page of m_intRecentNB items at PageIndex, and
        ''' binds them with prev/next paging.
        ''' </summary>
        Private Sub LoadRecentBlogs(ByVal PageIndex As Integer)
            Dim objQuery As New Query()
            Dim sorting As New List(Of SortItem)
            sorting.Add(New SortItem(SortColumn.Modified, SortDirection.Descending))
            With objQuery
                .SortItems = sorting
                .ContentType = Model.ContentType.Post
                .PageIndex = PageIndex
                .PageSize = m_intRecentNB
                ' The previous total count is read from the hidden field. If the field is empty or
                ' not a number, TryParse writes 0 into Count.
                Int32.TryParse(hdnRecentCount.Value, .Count)
            End With

            Dim lst As PagedList(Of Content) = ContentManager.Search(objQuery)

            ' If the search finds nothing, the repeater and paging links are left as they were,
            ' with no rebinding.
            If lst.ItemCount > 0 Then
                hdnRecentCount.Value = lst.ItemCount.ToString

                With repRecent
                    .PageSize = m_intRecentNB
                    .PageDataSource = lst
                    .DataBind()
                End With

                With lnkPrevRecent
                    .Enabled = lst.HasPreviousPage
                    ' On page 2, previous carries "1" and next carries "3". On page 0, previous
                    ' carries "-1", but HasPreviousPage has already disabled it.
                    .CommandArgument = (PageIndex - 1).ToString
                End With

                With lnkNextRecent
                    .Enabled = lst.HasNextPage
                    .CommandArgument = (PageIndex + 1).ToString
                End With

            End If
        End Sub

        ''' <summary>
        ''' Same flow as LoadRecentBlogs, but it ranks posts by popularity, shows one per page, and
        ''' only counts posts since 30 days before the server's local current time.
        ''' </summary>
        Private Sub LoadMostViewed(ByVal PageIndex As Integer)
            Dim objQuery As New Query()
            Dim sorting As New List(Of SortItem)
            sorting.Add(New SortItem(SortColumn.Popularity, SortDirection.Descending))
            With objQuery
                .SortItems = sorting
                .ContentType = Model.ContentType.Post
                .PageIndex = PageIndex
                .PageSize = m_intMostViewed
                .FromDate = Now.AddDays(-30)
                Int32.TryParse(hdnMostViewedCount.Value, .Count)
            End With

            Dim lst As PagedList(Of Content) = ContentManager.Search(objQuery)

            If lst.ItemCount > 0 Then
                hdnMostViewedCount.Value = lst.ItemCount.ToString

                With repMostViewed
                    .PageSize = m_intMostViewed
                    .PageDataSource = lst
                    .DataBind()
                End With

                With lnkPrevMost
                    .Enabled = lst.HasPreviousPage
                    .CommandArgument = (PageIndex - 1).ToString
                End With

                With lnkNextMost
                    .Enabled = lst.HasNextPage
                    .CommandArgument = (PageIndex + 1).ToString
                End With

            End If
        End Sub

        ''' <summary>
        ''' Same flow again for comments instead of posts, newest-created first and limited to the
        ''' blog space.
        ''' </summary>
        Private Sub LoadLatestComments(ByVal PageIndex As Integer)
            Dim objQuery As New Query()
            Dim sorting As New List(Of SortItem)
            sorting.Add(New SortItem(SortColumn.Created, SortDirection.Descending))
            With objQuery
                .SortItems = sorting
                .ContentType = Model.ContentType.Comment
                .PageIndex = PageIndex
                .PageSize = m_intComments
                .Space = Space.Blog
                Int32.TryParse(hdnCommentsCount.Value, .Count)
            End With

            Dim lst As PagedList(Of Content) = ContentManager.Search(objQuery)

            If lst.ItemCount > 0 Then
                hdnCommentsCount.Value = lst.ItemCount.ToString

                With repComments
                    .PageSize = m_intComments
                    .PageDataSource = lst
                    .DataBind()
                End With

                With lnkPrevComments
                    .Enabled = lst.HasPreviousPage
                    .CommandArgument = (PageIndex - 1).ToString
                End With

                With lnkNextComments
                    .Enabled = lst.HasNextPage
                    .CommandArgument = (PageIndex + 1).ToString
                End With

            End If
        End Sub

        Private Sub LoadMyBlogs()
            ' Loads the blogs created by the current user. The whole My Blogs block is hidden when
            ' there are none.
            Dim lst As PagedList(Of Content) = ContentManager.GetForUser(UserManager.CurrentUser.ID, Model.ContentType.Blog, ChangeItemType.CreatedBy, 0, 0, 0)
            If lst.Count = 0 Then
                divMyBlogs.Visible = False
            Else
                repMyBlogs.DataSource = lst
                repMyBlogs.DataBind()
            End If

        End Sub

        Private Sub repRecent_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repRecent.ItemDataBound
            ' Header, footer and separator rows carry no DataItem, so only data rows are filled.
            If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
                Dim objContent As Content = DirectCast(e.Item.DataItem, Content)
                Dim anchor As HtmlAnchor = CType(e.Item.FindControl("anchorTitle"), HtmlAnchor)
                anchor.InnerText = objContent.Title
                anchor.HRef = objContent.Url

                Dim img As HtmlImage = CType(e.Item.FindControl("imgPhoto"), HtmlImage)
                ' The parent is cast to Blog. A parent of any other type throws
                ' InvalidCastException here, and a post with no parent or no avatar gets the
                ' theme's placeholder image.
                If objContent.Parent IsNot Nothing AndAlso DirectCast(objContent.Parent, Blog).Avatar IsNot Nothing Then
                    ' The avatar is shown as a 62 by 78 thumbnail URL, resolved to a client path.
                    img.Src = PathHelper.ResolveUrl(DirectCast(objContent.Parent, Blog).Avatar.GetThumbUrl(62, 78))
                Else
                    img.Src = Web.UI.Managers.ThemeManager.GetUrl("img/blognoperson.gif")
                End If
                CType(e.Item.FindControl("litByline"), Literal).Text = PageHelper.GetByline(objContent, ChangeItemType.CreatedBy)

                ' For example, a post at /blog/x with 3 comments gives a link to /blog/x#comments
                ' labelled "Comments (3)".
                CType(e.Item.FindControl("litComments"), Literal).Text = String.Format("<a href=""{0}#comments"">Comments ({1})</a>", objContent.Url, objContent.CommentCount)

                CType(e.Item.FindControl("ctlTagView"), TagView).LoadTags(objContent)

                ' The body has its tags stripped and is then shortened to 150 characters by
                ' Ellipsis before it is shown as the teaser.
                DirectCast(e.Item.FindControl("pDesc"), System.Web.UI.HtmlControls.HtmlGenericControl).InnerHtml = String.Format("{0}", objContent.Body.StripTags.Ellipsis(150))
            End If
        End Sub

        ''' <summary>
        ''' Fills the most viewed rows the same way as the recent rows, with the same 62 by 78
        ''' avatar and 150-character teaser.
        ''' </summary>
        Private Sub repMostViewed_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repMostViewed.ItemDataBound
            If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
                Dim objContent As Content = DirectCast(e.Item.DataItem, Content)
                Dim img As HtmlImage = CType(e.Item.FindControl("imgPhoto"), HtmlImage)
                If objContent.Parent IsNot Nothing AndAlso DirectCast(objContent.Parent, Blog).Avatar IsNot Nothing Then
                    img.Src = PathHelper.ResolveUrl(DirectCast(objContent.Parent, Blog).Avatar.GetThumbUrl(62, 78))
                Else
                    img.Src = Web.UI.Managers.ThemeManager.GetUrl("img/blognoperson.gif")
                End If
                CType(e.Item.FindControl("litByline"), Literal).Text = PageHelper.GetByline(objContent, ChangeItemType.CreatedBy)

                CType(e.Item.FindControl("litComments"), Literal).Text = String.Format("<a href=""{0}#comments"">Comments ({1})</a>", objContent.Url, objContent.CommentCount)

                CType(e.Item.FindControl("ctlTagView"), TagView).LoadTags(objContent)

                Dim anchor As HtmlAnchor = CType(e.Item.FindControl("anchorTitle"), HtmlAnchor)
                anchor.InnerText = objContent.Title
                anchor.HRef = objContent.Url

                DirectCast(e.Item.FindControl("pDesc"), System.Web.UI.HtmlControls.HtmlGenericControl).InnerHtml = String.Format("{0}", objContent.Body.StripTags.Ellipsis(150))

            End If
        End Sub

        Private Sub repComments_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repComments.ItemDataBound
            If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then

                Dim objContent As Content = DirectCast(e.Item.DataItem, Content)

                Dim anchor As HtmlAnchor = CType(e.Item.FindControl("anchorTitle"), HtmlAnchor)
                ' The comment's own stripped body, cut to 30 characters, serves as its link text.
                anchor.InnerHtml = objContent.Body.StripTags.Ellipsis(30)
                anchor.HRef = objContent.Url

                CType(e.Item.FindControl("litByline"), Literal).Text = PageHelper.GetByline(objContent, ChangeItemType.CreatedBy)
            End If
        End Sub

        ''' <summary>
        ''' The argument is the page index set by LoadRecentBlogs. If it cannot be parsed, intIndex
        ''' stays 0 and the first page is shown.
        ''' </summary>
        Protected Sub Recent_OnCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
            Dim intIndex As Integer
            Int32.TryParse(e.CommandArgument.ToString, intIndex)
            LoadRecentBlogs(intIndex)
        End Sub

        ''' <summary>
        ''' Pages the most viewed list with the index carried by lnkPrevMost or lnkNextMost.
        ''' </summary>
        Protected Sub MostViewed_OnCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
            Dim intIndex As Integer
            Int32.TryParse(e.CommandArgument.ToString, intIndex)
            LoadMostViewed(intIndex)
        End Sub

        ''' <summary>
        ''' Pages the comments list with the index carried by lnkPrevComments or lnkNextComments.
        ''' </summary>
        Protected Sub Comments_OnCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
            Dim intIndex As Integer
            Int32.TryParse(e.CommandArgument.ToString, intIndex)
            LoadLatestComments(intIndex)
        End Sub

        Private Sub txtFilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilter.TextChanged
            ' Text equal to the watermark means the user typed nothing, so no search runs.
            ' Otherwise the URL-encoded text goes to browseblogs as q, and the True argument ends
            ' the current response.
            If Not txtFilter.Text.Equals(wm.WatermarkText) Then
                Response.Redirect(String.Format("{0}browseblogs?q={1}", PathHelper.RootUrl, Server.UrlEncode(txtFilter.Text)), True)
            End If
        End Sub

#End Region

    End Class

End Namespace
