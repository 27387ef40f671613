Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Collections
Imports Sysazo.Incentive.Extensions
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.Controllers
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.UI.Controls

Namespace UI.Pages
''' <summary>
''' Shows one feed package: its title, summary, byline, tags and source feeds, a paged list of feed
''' items, and an action menu whose entries depend on the current user's access mask. OnPreInit
''' validates the request and sets the master page's body class and selected menu. OnInit handles a
''' tokenized delete request, fills the static content, counts a view on the first request only,
''' binds page 0 and builds the menu. The Prev/Next links call lnkFeedsPageing_Command, which
''' rebinds the page index held in their CommandArgument. The hidden field hdnHitCount carries the
''' total item count across postbacks, and each repeater row is filled in
''' repFeedItems_ItemDataBound.
''' </summary>
Public Class FeedPage
    Inherits PageBase

#Region "Declarations"

    ''' <summary>
    ''' Rows per page passed to GetFeedItemsByPackage; with 10, page index 2 covers items 21 to 30.
    ''' </summary>
    Private Const m_intPageSize As Integer = 10

#End Region

#Region "Event Handlers"

#Region "Init"

    Protected Overrides Sub OnPreInit(ByVal e As EventArgs)
        MyBase.OnPreInit(e)

        Me.ValidatePageRequest()
        Me.ValidatePageRequest(Model.ContentType.FeedPackage)

        Dim m As MasterPages.site = Me.Master
        m.BodyCssClass = "feed"
        m.SelectedMenu = "feeds"
    End Sub

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)
        Me.ctlPageTools.MenuReference = Me.ctlMenu

        ' A delete runs only when three checks all pass: action=delete, a token equal to
        ' PageHelper.DeleteToken() (the value LoadMenu puts in the delete link), and Delete
        ' permission. The redirect then returns the user to the feed list.
        If Request.QueryString("action") = "delete" AndAlso Request.QueryString("token") = PageHelper.DeleteToken() AndAlso ContentManager.HasAccess(AccessMask.Delete, MyBase.CurrentContent.AccessMask) Then
            ContentManager.Delete(MyBase.CurrentContent.ID, True)
            Response.Redirect(String.Format("{0}feeds", PathHelper.RootUrl))
        End If

        'Load Content
        Me.litTitle.Text = MyBase.CurrentContent.Title
        Me.pSummary.InnerHtml = MyBase.CurrentContent.Summary
        Me.divByline.Controls.Add(New LiteralControl(PageHelper.GetByline(MyBase.CurrentContent, ChangeItemType.CreatedBy)))
        Me.ctlTags.LoadTags(MyBase.CurrentContent)

        'Avoid two increments on postbacks
        If Not Me.Page.IsPostBack Then
            ContentHelper.IncrementViews(MyBase.CurrentContent.ID)
        End If

        ' The first request always binds page 0; on a paging postback the command handler binds
        ' the requested page afterwards, replacing this data.
        Me.LoadFeed(0)
        Me.LoadMenu()

        'Source
        Dim intCount As Integer
        ' The package's source feeds go to ctlSources; intCount is handed to the call along with
        ' the package ID and the two zero arguments.
        Me.ctlSources.Feeds = FeedManager.GetByPackage(MyBase.CurrentContent.ID, 0, 0, intCount)
    End Sub

#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' Builds three entries: a Feeds item, an Edit group holding only the actions this user may
    ''' perform, and a Back link.
    ''' </summary>
    Private Sub LoadMenu()
        Dim loEdit As New MenuItem

        'Feeds
        Me.ctlMenu.Items.Add(New MenuItem(Resources.incentive.Feeds))

        'Edit
        With loEdit
            .Items = New List(Of MenuItem)
            .Text = Resources.incentive.Edit
        End With

        If ContentManager.HasAccess(AccessMask.Write, MyBase.CurrentContent.AccessMask) Then
            loEdit.Items.Add(New MenuItem( _
                        Nothing, Resources.incentive.EditFeedPackage, Nothing, "e", _
                        String.Format("{0}pages/editfeed.aspx?id={1}", PathHelper.RootUrl, MyBase.CurrentContent.Slug), Nothing))
        End If

        If ContentManager.HasAccess(AccessMask.Administer, MyBase.CurrentContent.AccessMask) Then
            loEdit.Items.Add(New MenuItem( _
                        Nothing, Resources.incentive.SetPermissions, Nothing, "p", _
                        String.Format("{0}pages/editpermission.aspx?id={1}", PathHelper.RootUrl, MyBase.CurrentContent.Slug), Nothing))
        End If

        'Delete
        If ContentManager.HasAccess(AccessMask.Delete, MyBase.CurrentContent.AccessMask) Then
            Dim loDelete As New MenuItem
            With loDelete
                ' The link carries the same token that OnInit compares against. The confirm call's
                ' result is returned, so cancelling the dialog stops the navigation.
                .Url = String.Format("{0}?action=delete&token={1}", MyBase.CurrentContent.Url, PageHelper.DeleteToken())
                .ClientClick = String.Format("return window.confirm('{0}');", Resources.incentive.DeleteFeedQuestion)
                .Text = Resources.incentive.DeleteFeed
                .Hotkey = "d"
            End With

            loEdit.Items.Add(loDelete)
        End If

        ' An empty Edit group is not added, and the whole menu is then hidden, including the Feeds
        ' and Back items.
        If loEdit.Items.Count > 0 Then
            Me.ctlMenu.Items.Add(loEdit)
        Else
            Me.ctlMenu.Visible = False
        End If

        'Back
        Me.ctlMenu.Items.Add(New MenuItem("", Resources.incentive.Back, "", "", String.Format("{0}feeds", PathHelper.RootUrl), ""))
    End Sub

    Private Sub LoadFeed(ByVal intPageIndex As Integer)

        Dim intHitCount As Integer
        ' A missing or non-numeric value leaves intHitCount at 0.
        Integer.TryParse(Me.hdnHitCount.Value, intHitCount)

        Dim loFeedItems As PagedList(Of FeedItem) = FeedManager.GetFeedItemsByPackage(MyBase.CurrentContent.ID, intPageIndex, m_intPageSize, intHitCount)
        ' The total returned by this query is stored so that the next postback passes it back in.
        Me.hdnHitCount.Value = loFeedItems.ItemCount.ToString
        With Me.repFeedItems
            .PageDataSource = loFeedItems
            .DataBind()
        End With

        If loFeedItems.Count = 0 Then
            Me.divNoResult.Visible = True
            Me.divPager.Visible = False
        Else
            ' Example: PageIndex 1, PageSize 10, Count 7 and ItemCount 17 give the arguments 17,
            ' 11 and 17, meaning items 11 to 17 of 17.
            Me.lblResultCount.Text = String.Format(Resources.incentive.ReturnedItemsCount, loFeedItems.ItemCount, loFeedItems.PageIndex * loFeedItems.PageSize + 1, loFeedItems.PageIndex * loFeedItems.PageSize + loFeedItems.Count)

            With Me.lnkPrev
                ' On page 0 this argument is -1, but the link is disabled because HasPreviousPage
                ' is false.
                .CommandArgument = (intPageIndex - 1).ToString
                .Enabled = loFeedItems.HasPreviousPage
            End With

            With Me.lnkNext
                .CommandArgument = (intPageIndex + 1).ToString
                .Enabled = loFeedItems.HasNextPage
            End With

            Me.divNoResult.Visible = False
            Me.divPager.Visible = True
        End If
    End Sub

    Protected Sub lnkFeedsPageing_Command(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)

        Dim intPageIndex As Integer
        ' If the argument does not parse, the index stays 0 and the first page is shown.
        Integer.TryParse(e.CommandArgument.ToString, intPageIndex)
        Me.LoadFeed(intPageIndex)
    End Sub

#Region "Repeaters"

    ''' <summary>
    ''' Data bind Repeater items
    ''' </summary>
    Private Sub repFeedItems_ItemDataBound(sender As Object, e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repFeedItems.ItemDataBound

        ' Only data rows are filled; header, footer and separator templates are skipped.
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            Dim loFeedItem As FeedItem = CType(e.Item.DataItem, FeedItem)

            'Title
            Dim h3Title As HtmlControls.HtmlGenericControl = e.Item.FindControl("h3Title")
            ' The full title goes into the tooltip only when it is longer than the 65 characters
            ' shown by Ellipsis.
            If StringExtensions.StripTags(loFeedItem.Title).Length > 65 Then
                h3Title.Attributes.Add("title", StringExtensions.StripTags(loFeedItem.Title))
            End If
            h3Title.InnerHtml = StringExtensions.StripTags(loFeedItem.Title).Ellipsis(65)


            Dim divByline As PlaceHolder = CType(e.Item.FindControl("divByline"), PlaceHolder)
            ' Feed values inserted into the literal markup are HTML-encoded. The resource strings
            ' and the date line are inserted as they are.
            divByline.Controls.Add(New LiteralControl(
                                   String.Format("{0} <a href=""{1}"" alt=""{2}"" title=""{2}"" target=""_blank"">{3}</a>, {4} - <a href=""{5}"" alt="""" title=""{6}"" target=""_blank"">{6}</a> ",
                                                 Resources.incentive.From,
                                                 Server.HtmlEncode(loFeedItem.Feed.FeedUrl),
                                                 Server.HtmlEncode(loFeedItem.Feed.Title),
                                                 Server.HtmlEncode(loFeedItem.Feed.Title.Ellipsis(30)),
                                                 PageHelper.GetDateLine(loFeedItem.Published),
                                                 Server.HtmlEncode(loFeedItem.ItemUrl),
                                                 Resources.incentive.ReadOriginalPost)))

            'Content
            Dim divSummary As HtmlGenericControl = e.Item.FindControl("divSummary")
            ' Tags are stripped and entities decoded before encoding, so text that arrives already
            ' encoded, such as &amp;, is not encoded twice. The summary comes first, followed by
            ' the body in its own paragraph.
            divSummary.InnerHtml = String.Format("{0}<p>{1}</p>", Server.HtmlEncode(Server.HtmlDecode(StringExtensions.StripTags(loFeedItem.Summary))), Server.HtmlEncode(Server.HtmlDecode(StringExtensions.StripTags(loFeedItem.Body))))

            'Like
            Dim btnLike As Likes = e.Item.FindControl("btnLikeFeedItem")
            btnLike.ItemID = loFeedItem.ID

            Dim anchorLink As HtmlControls.HtmlAnchor = CType(e.Item.FindControl("anchorLink"), HtmlControls.HtmlAnchor)
            ' The anchor's HRef property is set directly, whereas the byline link above builds the
            ' same URL into literal markup with HtmlEncode.
            anchorLink.HRef = loFeedItem.ItemUrl
        End If
    End Sub

#End Region

#End Region
End Class
End Namespace
