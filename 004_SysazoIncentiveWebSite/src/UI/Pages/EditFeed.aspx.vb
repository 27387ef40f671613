' Lets a user create or edit a feed package: a title, filter, summary, tags and a list of feeds,
' each feed with an optional filter of its own. The working feed list and the per-feed filters
' live in view state across postbacks. Every handler that changes them reads the stored copy,
' changes it, writes it back and rebinds the feeds repeater. A search fills a second repeater with
' candidate sources, and each Add button there carries the URL and title in its command argument.
' Save writes the package, relinks its feeds from the view-state list and redirects to the feeds
' page.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Imports Sysazo.Incentive.Extensions
Imports Sysazo.Incentive.Model
Imports Label = System.Web.UI.WebControls.Label
Imports TextBox = System.Web.UI.WebControls.TextBox
Imports ImageButton = System.Web.UI.WebControls.ImageButton
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.Helper
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.Site.UI.MasterPages
Imports Sysazo.Incentive.Web.UI.Managers

Namespace UI.Pages
Partial Public Class EditFeed
    Inherits PageBase

    Const m_intFeedsSize As Integer = 10
    Const m_intLatestFeedsSize As Integer = 10

    Dim m_blnNewFeed As Boolean
    Dim m_intCounter As Integer = 0
    Private m_blnInternalSearch As Boolean = False

#Region " Properties "

    ''' <summary>
    ''' Returns a fresh empty list when view state holds none, so callers must assign the changed
    ''' list back for a change to persist; every handler here does that.
    ''' </summary>
    Private Property Feeds() As List(Of Feed)
        Get
            If Not ViewState("Feeds") Is Nothing Then
                Return DirectCast(ViewState("Feeds"), List(Of Feed))
            End If

            Return New List(Of Feed)
        End Get
        Set(ByVal value As List(Of Feed))
            ViewState("Feeds") = value
        End Set
    End Property

    ''' <summary>
    ''' Keyed by feed URL, the same key the repeater anchors, the save loop and the load in OnInit
    ''' use, so a filter follows its feed through add, edit, remove and save.
    ''' </summary>
    Private Property Filters() As Dictionary(Of String, String)
        Get
            If Not ViewState("Filters") Is Nothing Then
                Return DirectCast(ViewState("Filters"), Dictionary(Of String, String))
            End If

            Return New Dictionary(Of String, String)
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            ViewState("Filters") = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' With no current content the page is in create mode and checks the package-creation policy;
    ''' otherwise it checks Create access on the existing package.
    ''' </summary>
    Protected Overrides Sub OnPreInit(ByVal e As EventArgs)
        MyBase.OnPreInit(e)

        With DirectCast(Master, MasterPages.site)
            .SelectedMenu = "feeds"
            .BodyCssClass = "editfeed"
            .ShowSearch = False
            .HelpID = "editfeed"
        End With

        If CurrentContent Is Nothing Then
            CheckPolicy("createfeedpackage")
        Else
            CheckPageAccess(AccessMask.Create)
        End If
    End Sub

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        Dim curList As New List(Of Feed)
        Dim curFilters As New Dictionary(Of String, String)
        Dim strFilter As String
        Dim objFeed As Feed

        MyBase.OnInit(e)

        ' After a postback whose search box holds real text rather than the watermark, a startup
        ' script moves focus to the search button once the client application has loaded.
        If Page.IsPostBack Then
            If txtSearch.Text <> wmSearch.WatermarkText Then
                ScriptManager.RegisterStartupScript(Page, Page.GetType(), "focussearch", String.Format("Sys.Application.add_load(applicationLoadHandler);{0}function applicationLoadHandler() {{{0}document.getElementById('{1}').focus();{0}}}", ControlChars.NewLine, btnSearch.ClientID), True)
            End If
        End If

        ScriptManager.RegisterClientScriptInclude(Page, Me.GetType(), "feedscript", String.Format("{0}controls/scripts/feeds.js", PathHelper.RootUrl()))

        btnSearch.ImageUrl = ThemeManager.GetUrl("img/go.gif")

        ' m_blnNewFeed is set here, before OnLoad and the click handlers read it, and it drives
        ' both the create/edit branch in save and whether Delete is shown.
        If CurrentContent Is Nothing Then
            ctlForm.Title = Resources.incentive.CreateFeedPackage

            ContentHelper.SetMetaInformation(Page, Nothing, Resources.incentive.CreateFeedPackage, Nothing)

            m_blnNewFeed = True
        Else
            ' Edit mode also checks that the current content is a feed package before casting it
            ' in OnLoad and save.
            CheckPageAccess(AccessMask.Create)
            ValidatePageRequest(Model.ContentType.FeedPackage)

            ctlForm.Title = Resources.incentive.EditFeedPackage

            ContentHelper.SetMetaInformation(Page, Nothing, Resources.incentive.EditFeedPackage, Nothing)

            m_blnNewFeed = False

            ' Loads the package's existing feeds and their filters into view state. Only non-empty
            ' filters are stored, and a second feed with the same URL would make Dictionary.Add
            ' throw.
            For Each objFeed In FeedManager.GetByPackage(CurrentContent.ID, 0, 0, 0)
                curList.Add(objFeed)

                strFilter = FeedManager.GetFilter(CurrentContent.ID, objFeed.ID)
                If Not String.IsNullOrEmpty(strFilter) Then curFilters.Add(objFeed.FeedUrl, strFilter)
            Next

            Feeds = curList
            Filters = curFilters

            lnkDelete.OnClientClick = String.Format("return confirm('{0}');", Resources.incentive.DeleteFeedQuestion)
            ' Same confirm prompt as the click, but wraps an explicit postback so the keyboard
            ' shortcut deletes only after the user agrees.
            lnkDelete.ShortcutScript = String.Format("if (confirm('{0}')) {{ {1} }};", Resources.incentive.DeleteFeedQuestion, Page.ClientScript.GetPostBackEventReference(lnkDelete, Nothing))
        End If

        lnkDelete.Visible = (Not m_blnNewFeed)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)

        ' Binding on the first request fills the repeater from Feeds. On postback it rebuilds from
        ' view state, and handlers that change Feeds bind again afterwards.
        If Not Page.IsPostBack Then PopulateFeeds()

        ' Fields are filled only on the first request; on postback they keep what the user typed.
        ' Tags are shown comma-separated, e.g. a and b becomes "a, b".
        If Not Page.IsPostBack AndAlso m_blnNewFeed = False Then
            txtTitle.Text = CurrentContent.Title
            txtFilter.Text = DirectCast(CurrentContent, FeedPackage).Filter
            txtSummary.Text = CurrentContent.Summary
            txtTags.Text = String.Join(", ", CurrentContent.Tags.ToArray)

            txtTitle.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the empty-list message against the repeater and binds it from the view-state list,
    ''' which resets the row counter sequence used by the delete buttons.
    ''' </summary>
    Private Sub PopulateFeeds()
        If Feeds.Count = 0 Then
            divNoFeeds.Visible = True
            rptFeeds.Visible = False
        Else
            divNoFeeds.Visible = False
            rptFeeds.Visible = True
        End If

        With rptFeeds
            .DataSource = Feeds
            .DataBind()
        End With
    End Sub

    ''' <summary>
    ''' Rows are bound in list order, so m_intCounter equals the feed's index in Feeds;
    ''' RemoveFeed_Command parses that index back from the delete button's argument.
    ''' </summary>
    Private Sub repFeeds_ItemDataBound(ByVal sender As Object, ByVal e As RepeaterItemEventArgs) Handles rptFeeds.ItemDataBound
        If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim feItem As Feed = CType(e.Item.DataItem, Feed)

            With CType(e.Item.FindControl("lblTitle"), Label)
                ' The title is shortened for display and HTML-encoded, while the tooltip keeps the
                ' full title.
                .Text = HttpUtility.HtmlEncode(feItem.Title.Ellipsis(25))
                .ToolTip = feItem.Title
            End With

            With CType(e.Item.FindControl("btnDelete"), ImageButton)
                .ImageUrl = ThemeManager.GetUrl("img/feed-delete.png")
                .CommandArgument = m_intCounter.ToString()
                .OnClientClick = String.Format("return confirm('{0}');", Resources.incentive.DeleteFeedQuestion)
            End With

            With CType(e.Item.FindControl("lnkFeed"), HtmlAnchor)
                .InnerText = feItem.FeedUrl.Ellipsis(30)
                .Title = feItem.FeedUrl
                .HRef = feItem.FeedUrl
            End With

            ' Restores a filter the user entered earlier, so rebinding after add or remove does
            ' not lose typed filters that were saved to view state.
            If Filters.ContainsKey(feItem.FeedUrl) Then _
                DirectCast(e.Item.FindControl("txtFilter"), TextBox).Text = Filters.Item(feItem.FeedUrl)

            m_intCounter += 1
        End If
    End Sub

    Private Sub rptSources_ItemDataBound(ByVal sender As Object, ByVal e As RepeaterItemEventArgs) Handles rptSources.ItemDataBound
        If e.Item.ItemType = ListItemType.Header Then
            If m_blnInternalSearch Then
                DirectCast(e.Item.FindControl("litHeadline"), HtmlGenericControl).InnerHtml = String.Format(Resources.incentive.FeedsFoundWhenSearchingFor, HttpUtility.HtmlEncode(txtSearch.Text))
            Else
                DirectCast(e.Item.FindControl("litHeadline"), HtmlGenericControl).InnerHtml = String.Format(Resources.incentive.FoundAndValidatedRSS, HttpUtility.HtmlEncode(IIf(txtSearch.Text.StartsWith("http://") OrElse txtSearch.Text.StartsWith("https://"), txtSearch.Text, String.Format("http://{0}", txtSearch.Text)).ToString()))
            End If
        ElseIf e.Item.ItemType = ListItemType.AlternatingItem OrElse e.Item.ItemType = ListItemType.Item Then
            Dim kvpFeed As KeyValuePair(Of String, String) = DirectCast(e.Item.DataItem, KeyValuePair(Of String, String))

            With CType(e.Item.FindControl("lblTitle"), Label)
                .Text = HttpUtility.HtmlEncode(kvpFeed.Value.ToString.Ellipsis(25))
                .ToolTip = kvpFeed.Value.ToString()
            End With

            With CType(e.Item.FindControl("lnkFeed"), HtmlAnchor)
                .InnerText = kvpFeed.Key.ToString.Ellipsis(30)
                .Title = kvpFeed.Key.ToString()
                .HRef = kvpFeed.Key.ToString()
                .Target = "_blank"
            End With

            With CType(e.Item.FindControl("btnAdd"), ImageButton)
                .ImageUrl = ThemeManager.GetUrl("img/feed-add.png")
                ' Packs URL and title into one argument split on "$". Any "$" inside them is
                ' escaped first: URL "a$b" and title "T" become "a{\ds;}b$T", which splits back
                ' into exactly two parts.
                .CommandArgument = String.Format("{0}${1}", kvpFeed.Key.ToString.Replace("$", "{\ds;}"), kvpFeed.Value.ToString.Replace("$", "{\ds;}"))
            End With
        End If
    End Sub

    ''' <summary>
    ''' Takes the text box beside the clicked control and stores its text under the command argument
    ''' as the Filters key, then rebinds so the row shows it.
    ''' </summary>
    Protected Sub EditFilter_Command(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        Dim txtFilter As TextBox
        Dim curFilters As Dictionary(Of String, String)

        txtFilter = CType(DirectCast(sender, Control).Parent.FindControl("txtFilter"), TextBox)

        curFilters = Filters
        curFilters.Item(e.CommandArgument.ToString) = txtFilter.Text
        Filters = curFilters

        PopulateFeeds()
    End Sub

    ''' <summary>
    ''' Reverses the packing from rptSources: splits on "$" and restores escaped dollars. The
    ''' duplicate check relies on how Feed compares for equality; a duplicate only shows a message.
    ''' </summary>
    Protected Sub AddFeed_Command(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        Dim curFeeds As List(Of Feed)
        Dim objFeed As Feed = New Feed

        objFeed.FeedUrl = e.CommandArgument.ToString.Split("$"c)(0).Replace("{\ds;}", "$")
        objFeed.Title = e.CommandArgument.ToString.Split("$"c)(1).Replace("{\ds;}", "$")

        If Feeds.Contains(objFeed) = False Then
            curFeeds = Feeds
            curFeeds.Add(objFeed)
            Feeds = curFeeds

            PopulateFeeds()
        Else
            DisplayMessage(Resources.incentive.TheFeedIsAlreadyAdded, False)
        End If
    End Sub

    ''' <summary>
    ''' The key is the row anchor's HRef, which ItemDataBound set to the feed URL, so this matches
    ''' the keys used everywhere else. It adds a new entry or overwrites an existing one.
    ''' </summary>
    Protected Sub txtFilter_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim curFilters As Dictionary(Of String, String) = Filters
        Dim strUrl As String = DirectCast(CType(sender, Control).Parent.FindControl("lnkFeed"), HtmlAnchor).HRef

        If curFilters.ContainsKey(strUrl) Then
            curFilters.Item(strUrl) = CType(sender, TextBox).Text
        Else
            curFilters.Add(strUrl, CType(sender, TextBox).Text)
        End If

        Filters = curFilters
    End Sub

    ''' <summary>
    ''' The filter is removed first, while the URL can still be read from the item at this index;
    ''' removing the feed after that shifts later indexes, and the rebind renumbers the buttons.
    ''' </summary>
    Protected Sub RemoveFeed_Command(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        Dim curFeeds As List(Of Feed)
        Dim intIndex As Integer = Integer.Parse(e.CommandArgument.ToString())
        Dim curFilters As Dictionary(Of String, String) = Filters

        curFeeds = Feeds

        If curFilters.ContainsKey(curFeeds.Item(intIndex).FeedUrl) Then _
            curFilters.Remove(curFeeds.Item(intIndex).FeedUrl)

        curFeeds.RemoveAt(intIndex)
        Feeds = curFeeds
        Filters = curFilters

        PopulateFeeds()
    End Sub

    ''' <summary>
    ''' An empty term or the watermark text does nothing. A term containing "." is treated as an
    ''' address to fetch feeds from, falling back to the internal search when nothing is found; any
    ''' other term goes straight to the internal search.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSearch.Click
        Dim colSources As New Dictionary(Of String, String)
        Dim strSearch As String

        strSearch = txtSearch.Text

        If strSearch.Length = 0 OrElse wmSearch.WatermarkText = strSearch Then Return

        If strSearch.Contains(".") Then
            colSources = FeedManager.FetchFeeds(strSearch)

            If colSources.Count = 0 Then
                colSources = SearchInternalFeeds(strSearch)
            End If
        Else
            colSources = SearchInternalFeeds(strSearch)
        End If

        LoadSources(colSources)
    End Sub

    ''' <summary>
    ''' Maps each matching feed's URL to its title and sets the flag that tells the sources header
    ''' which headline to show. Two results with the same URL would make Dictionary.Add throw.
    ''' </summary>
    Private Function SearchInternalFeeds(ByVal strSearch As String) As Dictionary(Of String, String)
        Dim colSources As New Dictionary(Of String, String)

        For Each objSource As Feed In FeedManager.Search(strSearch, 0, 0, Nothing)
            colSources.Add(objSource.FeedUrl, objSource.Title)
        Next

        m_blnInternalSearch = True

        Return colSources
    End Function

    ''' <summary>
    ''' Binding happens only when there are results; otherwise the no-sources message replaces the
    ''' repeater.
    ''' </summary>
    Private Sub LoadSources(ByVal colSources As Dictionary(Of String, String))
        If colSources.Count > 0 Then
            divNoSources.Visible = False

            With rptSources
                .Visible = True
                .DataSource = colSources
                .DataBind()
            End With
        Else
            divNoSources.Visible = True
            rptSources.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Validation runs before anything is written: a missing title or any invalid tag stops the
    ''' save with a message and leaves the package unchanged.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim curACL As New List(Of AccessControlEntry)
        Dim curFilters As Dictionary(Of String, String) = Filters
        Dim intCount As Integer = 0
        Dim flPackage As FeedPackage
        Dim strFilter As String
        Dim colTags As List(Of String)

        colTags = PageHelper.GetTags(txtTags.Text)

        If String.IsNullOrEmpty(txtTitle.Text) Then
            DisplayMessage(Resources.incentive.EnterATitleForTheFeedPackage, True)
            Return
        End If

        For Each strTag As String In colTags
            If PageHelper.IsTagValid(strTag) = False Then
                DisplayMessage(Resources.incentive.InvalidTagCharacter, True)
                Return
            End If
        Next

        ' In create mode the package gets a two-entry ACL. After Insert, CurrentContent points to
        ' it so the feed linking below uses its ID.
        If m_blnNewFeed Then
            flPackage = New FeedPackage

            ' A new package gets an entry for Everyone with view and an entry for the creator with
            ' FullControl.
            curACL.Add(New AccessControlEntry(Nothing, UserManager.Everyone.ID, AccessMask.Read))
            curACL.Add(New AccessControlEntry(UserManager.CurrentUser.ID, Nothing, AccessMask.All))

            With flPackage
                .Title = txtTitle.Text
                .Filter = txtFilter.Text
                .Summary = txtSummary.Text
                .AccessControlList = curACL
                .Tags = colTags
            End With

            ContentManager.Insert(flPackage, True)

            CurrentContent = flPackage
        Else
            ' In edit mode the package fields are updated and the existing feed links are removed,
            ' so the loop below re-adds the links exactly as the view-state list has them.
            flPackage = DirectCast(CurrentContent, FeedPackage)
            With flPackage
                .Title = txtTitle.Text
                .Filter = txtFilter.Text
                .Summary = txtSummary.Text
                .Tags = colTags
            End With

            ContentManager.Update(flPackage, True)

            For Each objFeed As Feed In FeedManager.GetByPackage(CurrentContent.ID)
                FeedManager.RemoveFromPackage(CurrentContent.ID)
            Next
        End If


        ' A feed already stored under the same URL is reused by its ID. Otherwise the feed is
        ' inserted with empty raw XML and site URL and linked by the ID it holds after Insert. A
        ' feed without a filter is linked with an empty one.
        For Each objFeed As Feed In Feeds
            Dim objDBFeed As Feed = FeedManager.GetByLink(objFeed.FeedUrl)

            If curFilters.ContainsKey(objFeed.FeedUrl) Then
                strFilter = curFilters.Item(objFeed.FeedUrl)
            Else
                strFilter = ""
            End If

            If objDBFeed Is Nothing Then
                objFeed.RawXml = ""
                objFeed.SiteUrl = ""

                FeedManager.Insert(objFeed)

                FeedManager.AddToPackage(CurrentContent.ID, objFeed.ID, strFilter)
            Else
                FeedManager.AddToPackage(CurrentContent.ID, objDBFeed.ID, strFilter)
            End If
        Next

        Response.Redirect(String.Format("{0}feeds", PathHelper.RootUrl()))
    End Sub

    Private Sub lnkCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkCancel.Click
        Response.Redirect(String.Format("{0}feeds", PathHelper.RootUrl()))
    End Sub

    ''' <summary>
    ''' Deletes the current package and returns to the feeds list. The button is only visible in
    ''' edit mode, and the client asks for confirmation first.
    ''' </summary>
    Private Sub lnkDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkDelete.Click
        ContentManager.Delete(CurrentContent.ID, True)

        Response.Redirect(String.Format("{0}feeds", PathHelper.RootUrl()))
    End Sub
End Class
End Namespace
