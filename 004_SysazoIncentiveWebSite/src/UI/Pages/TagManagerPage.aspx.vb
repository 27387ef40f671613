' Administers tags across the site, ten per page. It searches them by a filter, lets the user
' collect tags from the results into a list box, and renames every collected tag to one new name.
' It also deletes single tags after a browser confirmation. Reloads after search, paging, rename
' and delete all call LoadTags with the current filter text. Only search and first load start from
' page 0 by choice, and rename and delete also reset the inputs.
Option Strict On
Option Explicit On 

Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Collections
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.UI.MasterPages

Namespace UI.Pages
Public Class TagManagerPage
    Inherits PageBase

    ''' <summary>
    ''' Shared by the search call, the repeater and the navigation panel so all three agree on page
    ''' size.
    ''' </summary>
    Private Const m_intPageSize As Integer = 10

    Protected Overrides Sub OnPreInit(ByVal e As EventArgs)
        MyBase.OnPreInit(e)

        Dim objMasterPageBase As MasterPageBase = CType(Master, MasterPageBase)
        objMasterPageBase.SelectedMenu = "settings"
        objMasterPageBase.BodyCssClass = "settings tagmanager"
        objMasterPageBase.HelpID = "tagmanager"

        ' Checked after the master page is set up, so the policy check runs last in OnPreInit.
        CheckPolicy("tagmanager")
    End Sub

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)

        ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.TagManager, Nothing)

        ctlNavPanel.PageSize = m_intPageSize

        btnCancel.HRef = String.Format("{0}settings", PathHelper.RootUrl)

        If Not Page.IsPostBack Then
            ' Only the first request loads here, and later loads come from the event handlers.
            LoadTags(0, "")
        End If
    End Sub

    Private Sub LoadTags(ByVal intPageIndex As Integer, ByVal strFilter As String)
        ' Count is the number of tags on this page, while ItemCount is the total match count that
        ' feeds the navigation below.
        Dim lstTags As PagedList(Of Tag) = TagManager.Search(strFilter, intPageIndex, m_intPageSize)
        If lstTags.Count > 0 Then
            With repTags
                .PageSize = m_intPageSize
                .PageDataSource = lstTags
                .DataBind()
            End With
            divResult.Visible = True
            ctlNavPanel.Visible = True
            divListStatus.Visible = False
        Else
            divResult.Visible = False
            ctlNavPanel.Visible = False
            ' Binding with no new data source runs in this branch too, while the result block
            ' stays hidden.
            repTags.DataBind()
            divListStatus.Visible = True
            divListStatus.InnerHtml = Resources.incentive.NoTagsFound
        End If
        ' Runs in both branches so the navigation reflects the latest search even when nothing
        ' matched.
        ctlNavPanel.SetNavigation(intPageIndex, lstTags.ItemCount)
    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        LoadTags(0, txtFilter.Text)
    End Sub

    Private Sub repTags_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repTags.ItemDataBound
        If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
            ' Apostrophes are escaped so the message can't end the JavaScript string early, and a
            ' false return from the confirm dialog stops the postback.
            CType(e.Item.FindControl("btnDelete"), LinkButton).Attributes.Add("onclick", "return window.confirm('" & Resources.incentive.DeleteSelectedTag.Replace("'", "\'") & "');")
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        ' Both checks return before any rename, so a missing selection or name changes nothing.
        If lstTags.Items.Count = 0 Then
            DisplayMessage(Resources.incentive.AddTagsToListBox, False)
            Return
        End If

        If String.IsNullOrEmpty(txtNewTagName.Text) Then
            DisplayMessage(Resources.incentive.SpecifyTagName, False)
            Return
        End If

        'Rename all tags to new tag
        For Each li As ListItem In lstTags.Items
            ' Each selected tag is renamed to the same name, so picking "a" and "b" and entering
            ' "c" merges both into "c".
            TagManager.Rename(li.Value, txtNewTagName.Text)
        Next

        'Reload the tag list
        LoadTags(0, txtFilter.Text)
        ' Cleared after reloading so a second click doesn't repeat the rename.
        txtNewTagName.Text = ""
        lstTags.Items.Clear()
    End Sub

    Protected Sub lnkTag_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim strTag As String = CType(sender, LinkButton).CommandArgument
        ' Skips tags already in the list so each is renamed only once.
        If lstTags.Items.FindByValue(strTag) Is Nothing Then
            lstTags.Items.Add(New ListItem(strTag, strTag))
        End If
    End Sub

    Protected Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim strTag As String = CType(sender, LinkButton).CommandArgument

        'Delete the tag
        TagManager.Remove(New Nullable(Of Integer), strTag)
        'Reload the tag list
        LoadTags(0, txtFilter.Text)
        txtNewTagName.Text = ""
        ' The selection is cleared as the list may hold the deleted tag.
        lstTags.Items.Clear()
    End Sub

    Private Sub ctlNavPanel_NavigationChanged(ByVal PageIndex As Integer) Handles ctlNavPanel.NavigationChanged
        ' Keeps the current filter text while moving between pages.
        LoadTags(PageIndex, txtFilter.Text)
    End Sub

End Class
End Namespace
