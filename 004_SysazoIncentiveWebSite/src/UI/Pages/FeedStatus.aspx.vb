' Shows a filtered, paged list of feeds and lets the user open one feed in an edit panel, which
' also shows a paged list of that feed's status entries. A first load or a search fills the list
' from page 0. Clicking a feed link stores its ID in ViewState and loads the edit panel. Save,
' delete, clear items, reset and synchronize all act on that stored ID, then refresh the list and
' switch back to the list panel. The populate methods write the target page index into each
' prev/next link's CommandArgument, and the paging handlers read it back.
Imports System.Web.UI.WebControls

Namespace UI.Pages
Public Class FeedStatusPage
    Inherits PageBase

    ''' <summary>
    ''' Feeds shown per list page; the status list uses the smaller size below.
    ''' </summary>
    Private Const m_intPageSize As Integer = 15
    Private Const m_intPageSizeStatus As Integer = 10

    ''' <summary>
    ''' Kept in ViewState so that later postbacks from the edit panel still know which feed was
    ''' opened; 0 is passed as the default when nothing was stored yet.
    ''' </summary>
    Private Property CurrentFeedID() As Integer
        Get
            Return Helper.ViewStateHelper.GetInteger(ViewState, "CurrentFeedID", 0)
        End Get
        Set(ByVal value As Integer)
            ViewState("CurrentFeedID") = value
        End Set
    End Property

    ''' <summary>
    ''' Remembered so that save, clear, reset and synchronize can return the list to the page the
    ''' user was on.
    ''' </summary>
    Private Property CurrentPageIndex() As Integer
        Get
            Return Helper.ViewStateHelper.GetInteger(ViewState, "CurrentPageIndex", 0)
        End Get
        Set(ByVal value As Integer)
            ViewState("CurrentPageIndex") = value
        End Set
    End Property

#Region " Event Handlers "

    Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
        MyBase.OnPreInit(e)

        With CType(Master, MasterPageBase)
            .SelectedMenu = "settings"
            .BodyCssClass = "settings feedstatus"
            .HelpID = "feedstatus"
        End With

        CheckPolicy("maillog")

    End Sub

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)

        'Set the form's title
        Global.Sysazo.Incentive.Web.Helper.ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.FeedStatus, Nothing)

        ' Navigates on the client to the settings page under the root URL and returns false, so no
        ' postback happens.
        btnCancel.OnClientClick = String.Format("window.location.href = '{0}settings';return false;", Global.Sysazo.Incentive.Web.Helper.PathHelper.RootUrl())
        ' Returning the confirm result lets the user cancel; false stops the postback, so the
        ' server handler never runs.
        btnDelete.OnClientClick = String.Format("return window.confirm('{0}');", Resources.incentive.DeleteFeedQuestion)
        btnDeleteFeedItems.OnClientClick = String.Format("return window.confirm('{0}');", Resources.incentive.DeleteFeedItemsQuestion)
        btnReset.OnClientClick = String.Format("return window.confirm('{0}');", Resources.incentive.ResetFeedStatusQuestion)

        ' Only the first request fills the list; on postbacks the handlers below repopulate
        ' whatever they change.
        If Not Page.IsPostBack Then
            PopulateList(0)
            txtFilter.Focus()
        End If
    End Sub

    Private Sub repList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repList.ItemDataBound
        If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim objFeed As Model.Feed = CType(e.Item.DataItem, Model.Feed)
        End If
    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        PopulateList(0)
        txtFilter.Focus()
    End Sub

    Private Sub btnBack_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ctlForm.Visible = True
        ctlFeedForm.Visible = False
    End Sub

    Private Sub btnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Re-fetches the feed by the stored ID and copies the form values onto it; if the feed no
        ' longer exists, nothing is updated but the list is still refreshed.
        Dim feed As Model.Feed = Logic.FeedManager.Get(CurrentFeedID)
        If feed IsNot Nothing Then
            With feed
                .Title = txtTitle.Text
                .FeedUrl = txtFeedUrl.Text
                .Enabled = chkEnabled.Selected
            End With
            Logic.FeedManager.Update(feed)
        End If
        PopulateList(CurrentPageIndex)
        ctlForm.Visible = True
        ctlFeedForm.Visible = False
    End Sub

    Private Sub btnDelete_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Logic.FeedManager.Remove(CurrentFeedID)
        ' Returns to page 0 rather than the stored index, unlike the other actions.
        PopulateList(0)
        ctlForm.Visible = True
        ctlFeedForm.Visible = False
    End Sub

    Private Sub btnDeleteFeedItems_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteFeedItems.Click
        Logic.FeedManager.RemoveAllFeedItems(CurrentFeedID)
        PopulateList(CurrentPageIndex)
        ctlForm.Visible = True
        ctlFeedForm.Visible = False
    End Sub

    Private Sub btnReset_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Logic.FeedManager.RemoveAllFeedStatus(CurrentFeedID)
        PopulateList(CurrentPageIndex)
        ctlForm.Visible = True
        ctlFeedForm.Visible = False
    End Sub

    Private Sub btnSynchronize_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSynchronize.Click
        Dim feed As Model.Feed = Logic.FeedManager.Get(CurrentFeedID)
        If feed IsNot Nothing Then
            ' Passes the URL stored for the feed, not the text box value, so unsaved URL edits are
            ' not used.
            Logic.FeedManager.Synchronize(feed.FeedUrl)
        End If
        PopulateList(CurrentPageIndex)
        ctlForm.Visible = True
        ctlFeedForm.Visible = False
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it must be wired from the markup of the repeated links;
    ''' Integer.Parse throws if CommandArgument is not an integer.
    ''' </summary>
    Protected Sub lnkFeed_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ctlForm.Visible = False
        ctlFeedForm.Visible = True
        CurrentFeedID = Integer.Parse(CType(sender, LinkButton).CommandArgument)
        ' The ID must be stored before loading, because PopulateFeedStatus reads CurrentFeedID
        ' rather than taking it as an argument.
        LoadFeed(CurrentFeedID)
    End Sub

    Private Sub lnkFeedNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkFeedNext.Click
        Dim pageIndex As Integer
        ' If parsing fails, TryParse leaves pageIndex at 0, so the list falls back to the first
        ' page.
        Integer.TryParse(CType(sender, LinkButton).CommandArgument, pageIndex)
        PopulateList(pageIndex)
    End Sub

    Private Sub lnkFeedPrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkFeedPrev.Click
        Dim pageIndex As Integer
        Integer.TryParse(CType(sender, LinkButton).CommandArgument, pageIndex)
        PopulateList(pageIndex)
    End Sub

    Private Sub lnkNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkNext.Click
        Dim pageIndex As Integer
        Integer.TryParse(CType(sender, LinkButton).CommandArgument, pageIndex)
        PopulateFeedStatus(pageIndex)
    End Sub

    Private Sub lnkPrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkPrev.Click
        Dim pageIndex As Integer
        Integer.TryParse(CType(sender, LinkButton).CommandArgument, pageIndex)
        PopulateFeedStatus(pageIndex)
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Fetches one page of feeds matching the filter text, records the index, binds or shows the
    ''' empty message, then prepares the paging links.
    ''' </summary>
    Private Sub PopulateList(ByVal intPageIndex As Integer)

        Dim lstFeeds As Collections.PagedList(Of Model.Feed)
        Dim intTotal As Integer = 0

        lstFeeds = Logic.FeedManager.GetFeeds(txtFilter.Text, intPageIndex, m_intPageSize, intTotal)

        CurrentPageIndex = intPageIndex

        ' With no matches, the result block is hidden and the info block shows the "no items" text
        ' instead.
        If lstFeeds.Count > 0 Then
            With repList
                .PageSize = m_intPageSize
                .PageDataSource = lstFeeds
                .DataBind()
            End With
            divResult.Visible = True
            divResultInfo.Visible = False
        Else
            divResult.Visible = False
            divResultInfo.Visible = True
            divResultInfo.InnerHtml = Resources.incentive.NoItemsToDisplay
        End If

        ' For example, on page 2 the previous link carries "1" and the next link "3"; on page 0
        ' the previous link carries "-1", which is unreachable only because the Enabled flags
        ' below disable that link.
        lnkFeedPrev.CommandArgument = (intPageIndex - 1).ToString
        lnkFeedNext.CommandArgument = (intPageIndex + 1).ToString

        lnkFeedPrev.Enabled = lstFeeds.HasPreviousPage
        lnkFeedNext.Enabled = lstFeeds.HasNextPage

    End Sub

    ''' <summary>
    ''' Same pattern as PopulateList, but for the opened feed's status entries, 10 per page; it does
    ''' not store the page index.
    ''' </summary>
    Private Sub PopulateFeedStatus(ByVal intPageIndex As Integer)

        Dim lstFeedStatus As Collections.PagedList(Of Model.FeedStatus)
        Dim intTotal As Integer = 0

        ' Depends on CurrentFeedID having been set by lnkFeed_Click.
        lstFeedStatus = Logic.FeedManager.GetFeedStatusByFeed(CurrentFeedID, intPageIndex, m_intPageSizeStatus, intTotal)

        If lstFeedStatus.Count > 0 Then
            With repStatus
                .DataSource = lstFeedStatus
                .DataBind()
            End With
            divStatusInfo.Visible = False
        Else
            repStatus.DataBind()
            divStatusInfo.Visible = True
            divStatusInfo.InnerHtml = Resources.incentive.NoItemsToDisplay
        End If

        lnkPrev.CommandArgument = (intPageIndex - 1).ToString
        lnkNext.CommandArgument = (intPageIndex + 1).ToString

        lnkPrev.Enabled = lstFeedStatus.HasPreviousPage
        lnkNext.Enabled = lstFeedStatus.HasNextPage

    End Sub

    ''' <summary>
    ''' Fills the edit fields and shows the first status page; if the feed is not found, the fields
    ''' keep their previous values and the status list is not refreshed.
    ''' </summary>
    Private Sub LoadFeed(ByVal intFeedID As Integer)

        Dim feed As Model.Feed = Logic.FeedManager.Get(intFeedID)

        If feed IsNot Nothing Then
            txtTitle.Text = feed.Title
            txtFeedUrl.Text = feed.FeedUrl
            chkEnabled.Selected = feed.Enabled
            PopulateFeedStatus(0)
        End If

    End Sub

#End Region

End Class
End Namespace
