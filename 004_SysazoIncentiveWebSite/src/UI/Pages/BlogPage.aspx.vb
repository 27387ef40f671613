Imports Sysazo.Incentive.Extensions
Imports Sysazo.Incentive.Helper
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Content = Sysazo.Incentive.Model.Content
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.UI.MasterPages
Imports Sysazo.Incentive.Web.Site.UI.Managers
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls


Namespace UI.Pages

    ''' <summary>
    ''' Render a blog page (with styling)
    ''' </summary>
    Partial Public Class BlogPage
        Inherits PageBase

#Region " Controls "

        Protected WithEvents divHeader As HtmlGenericControl
        Protected WithEvents ctlMenu As UI.Controls.Menu
        Protected WithEvents ctlTools As UI.Controls.PageTools
        Protected WithEvents locH2 As Localize
        Protected WithEvents ancRssRecent As HtmlAnchor
        Protected WithEvents repPostings As UI.Controls.Repeater
        Protected WithEvents hdnHitCount As HiddenField
        Protected WithEvents pStatus As HtmlGenericControl

        Protected WithEvents anchorPrevious As HtmlAnchor
        Protected WithEvents locPrevious As Localize
        Protected WithEvents anchorNext As HtmlAnchor
        Protected WithEvents locNext As Localize
        Protected WithEvents ctlFrame As UI.Controls.WidgetSingleFrame

#End Region

        ''' <summary>
        ''' The default number of postings per page; OnInit can replace it with the content
        ''' attribute "blog.nbofpostings".
        ''' </summary>
        Private m_intPageSize As Integer = 10
        ''' <summary>
        ''' Controls the excerpt in repPostings_ItemDataBound: -1 shows no description, 0 shows the
        ''' full body, and any other value is the excerpt length in characters.
        ''' </summary>
        Private m_intNbOfChars As Integer = 250

#Region "Page events"

        Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
            MyBase.OnPreInit(e)
            ValidatePageRequest()
            ' The request is validated twice, once generally and once for the Blog content type.
            ValidatePageRequest(Model.ContentType.Blog)
            With CType(Master, MasterPages.site)
                .BodyCssClass = "blog"
                .SelectedMenu = "blog"
                .HelpID = "blog"

                ' The site search box is scoped to this blog only when the "general.searchinblog"
                ' setting is "1".
                If SettingsManager.Get("general.searchinblog", "0") = "1" Then
                    .SearchWhat = CurrentContent.Type.ToString()
                    .SearchParent = CurrentContent
                End If
            End With
        End Sub

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)
            ctlTools.MenuReference = ctlMenu
            ' Deletion needs the delete action, a matching token and delete access. DeleteBlog
            ' redirects when it succeeds. If it fails, it shows a message and the page goes on
            ' rendering.
            If Request.QueryString("action") = "delete" AndAlso Request.QueryString("token") = PageHelper.DeleteToken() Then
                If ContentManager.HasAccess(CurrentContent.ID, AccessMask.Delete) Then
                    DeleteBlog()
                End If
            End If

            If Not String.IsNullOrEmpty(CurrentContent.Attributes("blog.nbofchars")) Then
                ' Integer.TryParse writes 0 when parsing fails, so an attribute that cannot be
                ' parsed means full bodies here and a page size of 0 in the next block.
                Integer.TryParse(CurrentContent.Attributes("blog.nbofchars"), m_intNbOfChars)
            End If

            If Not String.IsNullOrEmpty(CurrentContent.Attributes("blog.nbofpostings")) Then
                Integer.TryParse(CurrentContent.Attributes("blog.nbofpostings"), m_intPageSize)
            End If

            ' Runs before PopulateBlogPostings, which replaces locH2.Text on archive views, so the
            ' line break is lost there.
            locH2.Text = "<br />" & locH2.Text

            LoadHeader()
            If Not Page.IsPostBack Then
                ' Views are counted only on the first request, not on postbacks.
                ContentHelper.IncrementViews(CurrentContent.ID)
            End If

            Dim intPageIndex As Integer
            ' A missing or non-numeric pageindex falls back to the first page (index 0).
            If Integer.TryParse(Request.QueryString("pageindex"), intPageIndex) Then
                PopulateBlogPostings(CurrentContent, intPageIndex)
            Else
                PopulateBlogPostings(CurrentContent, 0)
            End If
        End Sub

#End Region

#Region " Methods & functions "

        ''' <summary>
        ''' Load header 
        ''' </summary>
        ''' <remarks>
        ''' Get a BlogDescription as control
        ''' </remarks>
        Private Sub LoadHeader()
            Dim ctlResult As Control = Nothing

            Dim objTest As New BlogTemplateManager
            ' The header is shown only if the template manager returns a control.
            ctlResult = objTest.LoadTemplate(Page, CurrentContent)

            If ctlResult IsNot Nothing Then
                divHeader.Controls.Add(ctlResult)
            End If
        End Sub

        ''' <summary>
        ''' Sort descending on date. Show subject, shortdescription, going to link, hitcounter, date and comments. no image.
        ''' </summary>
        Private Sub PopulateBlogPostings(ByVal objContent As Model.Content, ByVal intPageIndex As Integer)
            Dim q As New Query
            Dim dtmFrom As DateTime
            Dim dtmTo As DateTime
            Dim blnDateFilter As Boolean = False
            Dim intHitCount As Integer
            Dim strPath As String = ""

            Dim objSort As New List(Of SortItem)

            ' hdnHitCount carries the total item count from the previous request into q.Count, and
            ' is rewritten below from ItemCount. On a first load it parses to 0.
            Integer.TryParse(hdnHitCount.Value, intHitCount)

            ' "month" is expected as yyyyMM. Appending "010001" gives day 01 at 00:01. The end is
            ' built from the parsed year and month, plus DaysInMonth and "2359", so it is the last
            ' day at 23:59. If either parse fails, the "year" branch is tried next.
            If Not String.IsNullOrEmpty(Request.QueryString("month")) AndAlso _
            DateTime.TryParseExact(String.Format("{0}010001", Request.QueryString("month")), "yyyyMMddHHmm", Nothing, System.Globalization.DateTimeStyles.AdjustToUniversal, dtmFrom) AndAlso _
            DateTime.TryParseExact(String.Format("{0}{1}2359", dtmFrom.ToString("yyyyMM"), Date.DaysInMonth(dtmFrom.Year, dtmFrom.Month)), "yyyyMMddHHmm", Nothing, System.Globalization.DateTimeStyles.AdjustToUniversal, dtmTo) Then

                blnDateFilter = True

                locH2.Text = String.Format(Resources.incentive.Archive, dtmFrom.ToString("MMMM"))

            ElseIf Not String.IsNullOrEmpty(Request.QueryString("year")) AndAlso _
                DateTime.TryParseExact(String.Format("{0}01010001", Request.QueryString("year")), "yyyyMMddHHmm", Nothing, System.Globalization.DateTimeStyles.AdjustToUniversal, dtmFrom) AndAlso _
                DateTime.TryParseExact(String.Format("{0}12{1}2359", dtmFrom.ToString("yyyy"), Date.DaysInMonth(dtmFrom.Year, 12)), "yyyyMMddHHmm", Nothing, System.Globalization.DateTimeStyles.AdjustToUniversal, dtmTo) Then

                blnDateFilter = True

                locH2.Text = String.Format(Resources.incentive.Archive, dtmFrom.Year.ToString)

            End If

            ' Newest postings first.
            objSort.Add(New Model.SortItem(Model.SortColumn.Created, Model.SortDirection.Descending))


            With q
                .ParentID = objContent.ID
                .PageIndex = intPageIndex
                .PageSize = m_intPageSize
                .Count = intHitCount
                .ContentType = Model.ContentType.Post
                .Deep = False
                .SortItems = objSort
                ' Dates are set on the query only when one of the archive parameters parsed.
                If blnDateFilter Then
                    .FromDate = dtmFrom
                    .ToDate = dtmTo
                End If
            End With

            Dim objPostings As Collections.PagedList(Of Content) = ContentManager.Search(q)

            hdnHitCount.Value = objPostings.ItemCount.ToString

            If objPostings.Count = 0 Then
                With pStatus
                    .InnerHtml = Resources.incentive.NoPostings
                    .Visible = True
                End With
            End If

            ' A month filter starts and ends in the same month, but a year filter runs from
            ' January to December. The months therefore tell which query value to reuse in the
            ' pager links.
            If blnDateFilter Then
                If dtmFrom.Month = dtmTo.Month Then
                    strPath = Request.QueryString("month")
                Else
                    strPath = Request.QueryString("year")
                End If
            End If

            With anchorPrevious
                If objPostings.HasPreviousPage Then
                    If blnDateFilter Then
                        ' Links take the form Url/period/index when filtered, or Url/index
                        ' otherwise. The blog's own URL routing must map these back to the month
                        ' or year and pageindex parameters.
                        .HRef = String.Format("{0}/{1}/{2}", objContent.Url, strPath, CType((intPageIndex - 1), String))
                    Else
                        .HRef = String.Format("{0}/{1}", objContent.Url, CType((intPageIndex - 1), String))
                    End If
                Else
                    ' With no page in that direction the link is emptied and disabled.
                    .HRef = ""
                    .Disabled = True
                End If
            End With

            With anchorNext
                If objPostings.HasNextPage Then
                    If blnDateFilter Then
                        .HRef = String.Format("{0}/{1}/{2}", objContent.Url, strPath, CType((intPageIndex + 1), String))
                    Else
                        .HRef = String.Format("{0}/{1}", objContent.Url, CType((intPageIndex + 1), String))
                    End If
                Else
                    .HRef = ""
                    .Disabled = True
                End If
            End With

            With repPostings
                ' The repeater gets the same page size as the query, so its paging matches the
                ' data returned.
                .PageSize = m_intPageSize
                .PageDataSource = objPostings
                .DataBind()
            End With
        End Sub

        Private Sub repPostings_ItemDataBound(sender As Object, e As RepeaterItemEventArgs) Handles repPostings.ItemDataBound
            Dim strDesc As String

            ' Header, footer and separator rows have no data item, so only item rows are filled.
            If e.Item.ItemType = ListItemType.AlternatingItem OrElse e.Item.ItemType = ListItemType.Item Then
                Dim objContent As Model.Content = CType(e.Item.DataItem, Model.Content)

                With CType(e.Item.FindControl("anchorHeading"), HtmlAnchor)
                    .InnerHtml = objContent.Title
                    .HRef = String.Format("{0}", objContent.Url)
                End With

                ' The byline shows who created the posting and when, followed by the view count.
                CType(e.Item.FindControl("divByline"), PlaceHolder).Controls.Add(New LiteralControl(String.Format("{0}, {1} {2}", _
                    PageHelper.GetChangedBy(objContent.CreatedBy, objContent.CreatedName, objContent.Created), _
                    objContent.Views,
                    Resources.incentive.Views)))

                CType(e.Item.FindControl("ctlLikes"), UI.Controls.Likes).ItemID = objContent.ID

                ' Macros are run on the posting before its body is read below.
                Sysazo.Incentive.Web.UI.Managers.MacroManager.Run(objContent)
                If m_intNbOfChars = -1 Then
                    strDesc = ""
                ElseIf m_intNbOfChars = 0 Then
                    strDesc = objContent.Body
                Else
                    ' Tags are stripped before shortening, so the cut cannot split markup. A "read
                    ' more" link to the posting is then appended.
                    strDesc = StringExtensions.Ellipsis(StringExtensions.StripTags(objContent.Body), m_intNbOfChars) & String.Format(" <a href=""{0}"">{1}</a>", objContent.Url, Resources.incentive.ReadMore)
                End If
                CType(e.Item.FindControl("litDesc"), Literal).Text = strDesc

                With CType(e.Item.FindControl("anchorCount"), HtmlAnchor)
                    .InnerHtml = objContent.CommentCount.ToString
                    ' The comment count links to the comments anchor on the posting page.
                    .HRef = String.Format("{0}#comments", objContent.Url)
                End With

                CType(e.Item.FindControl("ctlTags"), UI.Controls.TagView).LoadTags(objContent)
            End If
        End Sub

        ''' <summary>
        ''' Delete the blog. Redirect to Parent
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub DeleteBlog()
            ' The parent is read before deletion, while the current content still exists.
            Dim objParent As Content = CurrentContent.Parent

            Try
                ContentManager.Delete(CurrentContent.ID, True)
            Catch ex As Exception
                Sysazo.Incentive.Web.UI.Managers.LoggingManager.Log("Error removing page.", ex)
                DisplayMessage(Resources.incentive.AnErrorHasOccurred)
                ' If deletion fails, the error is logged and no redirect happens, so the user
                ' stays on this page and sees the message.
                Exit Sub
            End Try

            If objParent Is Nothing Then
                ' A blog with no parent redirects to the blog start page under the site root.
                Response.Redirect(PathHelper.RootUrl & "pages/blogstart.aspx")
            Else
                Response.Redirect(objParent.Url)
            End If
        End Sub

#End Region

    End Class

End Namespace
