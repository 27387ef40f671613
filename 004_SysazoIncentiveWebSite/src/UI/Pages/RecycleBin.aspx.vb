' Lists deleted content in pages of 20, newest modification first, and lets the user restore or
' permanently delete checked items, or empty the whole bin. Checked IDs are kept as strings in an
' ArrayList. OnLoad reads that list back from view state on every request, and the checkbox
' handler writes it back after each change, so selections survive paging. PopulateList is the one
' path that queries, binds the repeater, toggles the buttons and updates the navigation panel.
' Every action ends by calling it with page index 0.
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports System.Collections.Generic
Imports Sysazo.Incentive.Collections
Imports Sysazo.Incentive.Extensions
Imports Sysazo.Incentive.Helper
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.UI.Managers

Namespace UI.Pages
Partial Public Class RecycleBinPage
    Inherits PageBase

    ''' <summary>
    ''' Selected content IDs as strings, carried across postbacks under the "recycleditems" view
    ''' state key; ItemDataBound reads it to re-check boxes.
    ''' </summary>
    Private m_arrItems As ArrayList
    ''' <summary>
    ''' Rows per page, shared by the query, the repeater and the navigation panel so their paging
    ''' agrees.
    ''' </summary>
    Private Const m_intPageSize As Integer = 20

#Region " Page lifecycle "

    Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
        MyBase.OnPreInit(e)

        With DirectCast(Master, MasterPageBase)
            .SelectedMenu = "settings"
            .BodyCssClass = "settings recyclebin"
            .HelpID = "recyclebin"
        End With

        CheckPolicy("recyclebin")
    End Sub

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)

        ' Set the meta information
        ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.RecycleBin, Nothing)

        ctlNavPanel.PageSize = m_intPageSize
        ' Single quotes in the resource text are escaped so the message cannot end the JavaScript
        ' string literal; returning the confirm result cancels the postback when the user
        ' declines.
        btnRestore.OnClientClick = String.Format("return window.confirm('{0}');", Resources.incentive.RestoreSelectedItems.Replace("'", "\'"))
        btnDelete.OnClientClick = String.Format("return window.confirm('{0}');", Resources.incentive.PermanentlyDeleteSelectedItems.Replace("'", "\'"))
        btnDeleteAll.OnClientClick = String.Format("return window.confirm('{0}');", Resources.incentive.PermanentlyDeleteAllItems.Replace("'", "\'"))
        ' Cancel navigates to the settings page in the browser and returns false, so no postback
        ' is made.
        btnCancel.OnClientClick = String.Format("window.location.href = '{0}settings';return false;", PathHelper.RootUrl())
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' The selection must be restored before any binding, because ItemDataBound compares each
        ' row against this list.
        If Not ViewState("recycleditems") Is Nothing Then
            m_arrItems = CType(ViewState("recycleditems"), ArrayList)
        Else
            m_arrItems = New ArrayList
        End If

        ' On postbacks only the event handlers rebind, each through PopulateList.
        If Not Page.IsPostBack Then
            PopulateList(0)
        End If

    End Sub
#End Region

    Private Sub PopulateList(ByVal intIndex As Integer)

        Dim objQuery As New Query()
        Dim objSortItems As New List(Of SortItem)

        With objQuery
            .SearchDeleted = True
            .ContentType = Sysazo.Incentive.Model.ContentType.All
            .PageIndex = intIndex
            .PageSize = m_intPageSize
            ' Sends the total hit count from the previous request with the query; on first load
            ' the hidden field is empty, TryParse fails and Count becomes 0.
            Integer.TryParse(hdnHitCounter.Value, .Count)
        End With


        objSortItems.Add(New SortItem(SortColumn.Modified, SortDirection.Descending))

        objQuery.SortItems = objSortItems

        Dim objTrash As PagedList(Of Content) = Sysazo.Incentive.Logic.ContentManager.Search(objQuery)

        ' Keeps the total across all pages for the next request and for SetNavigation below.
        hdnHitCounter.Value = objTrash.ItemCount.ToString

        ' Count is the number of rows on this page, so an empty page hides the table, disables all
        ' three actions and shows the status message.
        If objTrash.Count = 0 Then
            divResult.Visible = False
            divStatus.Visible = True
            btnDeleteAll.Enabled = False
            btnDelete.Enabled = False
            btnRestore.Enabled = False
            divStatus.InnerHtml = Resources.incentive.NoItemsToDisplay
            ctlNavPanel.Visible = False

        Else
            With repList
                .PageSize = m_intPageSize
                .PageDataSource = objTrash
                .DataBind()
            End With
            divResult.Visible = True
            divStatus.Visible = False
            btnDeleteAll.Enabled = True
            btnDelete.Enabled = True
            btnRestore.Enabled = True
            ctlNavPanel.Visible = True

        End If

        ' Runs in both branches so the panel always matches the current index and total, e.g. 45
        ' items at 20 per page span indices 0 to 2.
        ctlNavPanel.SetNavigation(intIndex, objTrash.ItemCount)

    End Sub

    ''' <summary>
    ''' Fills each data row with the title cut by Ellipsis(50), the parent's title as a tooltip when
    ''' there is a parent, and the item's ID in the checkbox's value attribute, which
    ''' chkItem_CheckedChanged reads back.
    ''' </summary>
    Private Sub repList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repList.ItemDataBound

        ' Header and footer rows have no data item, so this is Nothing there and the item-type
        ' check below keeps it from being used.
        Dim objItem As Content = CType(e.Item.DataItem, Content)

        If e.Item.ItemType = System.Web.UI.WebControls.ListItemType.Item OrElse _
           e.Item.ItemType = System.Web.UI.WebControls.ListItemType.AlternatingItem Then

            Dim chkItem As CheckBox = DirectCast(e.Item.FindControl("chkItem"), CheckBox)

            Dim tdText As System.Web.UI.HtmlControls.HtmlTableCell = DirectCast(e.Item.FindControl("tdText"), System.Web.UI.HtmlControls.HtmlTableCell)

            If Not objItem.Parent Is Nothing Then
                tdText.Attributes.Add("title", String.Format(Resources.incentive.RecycleTitle, objItem.Parent.Title))
            End If

            tdText.InnerText = objItem.Title.Ellipsis(50)

            chkItem.Attributes.Add("value", objItem.ID.ToString)

            ' Re-checks rows selected on earlier pages; IDs are compared as strings, the form they
            ' are stored in.
            If m_arrItems.Contains(objItem.ID.ToString) Then
                chkItem.Checked = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Wired from markup. The Contains tests keep the list free of duplicates and make a repeated
    ''' event harmless; the list is then saved to view state.
    ''' </summary>
    Protected Sub chkItem_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim currCheckbox As CheckBox = CType(sender, CheckBox)
        If currCheckbox.Checked = True AndAlso m_arrItems.Contains(currCheckbox.Attributes("value")) = False Then
            m_arrItems.Add(currCheckbox.Attributes("value"))
        ElseIf currCheckbox.Checked = False AndAlso m_arrItems.Contains(currCheckbox.Attributes("value")) = True Then
            m_arrItems.Remove(currCheckbox.Attributes("value"))
        End If

        ViewState("recycleditems") = m_arrItems

    End Sub

    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click

        ' Each stored ID string is converted to Integer as it is assigned to the loop variable.
        For Each intID As Integer In m_arrItems
            ContentManager.Restore(intID)
        Next

        ' Clearing and saving the list stops later requests from re-checking or acting again on
        ' items that were already processed.
        m_arrItems.Clear()

        ViewState("recycleditems") = m_arrItems

        PopulateList(0)

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        For Each intID As Integer In m_arrItems
            ContentManager.Remove(intID, False)
        Next

        m_arrItems.Clear()

        ViewState("recycleditems") = m_arrItems

        PopulateList(0)

    End Sub

    Private Sub btnDeleteAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteAll.Click

        Dim objQuery As New Query()

        With objQuery
            .SearchDeleted = True
            .ContentType = Sysazo.Incentive.Model.ContentType.All
            .PageIndex = 0
            ' Unlike PopulateList, no sort or hit count is set; the loop acts on whatever the
            ' search returns.
            .PageSize = 0
        End With

        For Each c As Content In ContentManager.Search(objQuery)
            ContentManager.Remove(c.ID, False)
        Next

        PopulateList(0)

    End Sub

    ''' <summary>
    ''' Raised by the navigation panel with the target page index; the selection list is left
    ''' untouched, so checks persist across pages.
    ''' </summary>
    Private Sub ctlNavPanel_NavigationChanged(ByVal PageIndex As Integer) Handles ctlNavPanel.NavigationChanged
        PopulateList(PageIndex)
    End Sub

End Class
End Namespace
