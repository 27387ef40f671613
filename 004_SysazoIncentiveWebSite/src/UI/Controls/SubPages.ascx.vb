Imports System
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports Sysazo.Incentive
Imports Sysazo.Incentive.Collections
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Content = Sysazo.Incentive.Model.Content
Imports Sysazo.Incentive.Web.Helper

Namespace UI.Controls
Public Class SubPages
    Inherits UserControlBase

    ''' <summary>
    ''' Used both as the fetch size and in the arithmetic for the "showing x to y" text.
    ''' </summary>
    Private Const m_intPageSize As Integer = 20


    ''' <summary>
    ''' Initialize
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)

        'Add menu
        menu.Items.Add(New MenuItem(Nothing, Resources.incentive.SubPages, Nothing, Nothing, Nothing, Nothing))

        'Add submenu items

        If ContentManager.HasAccess(CurrentContent.ID, AccessMask.Create) Then
            Dim CreateItem As MenuItem
            ' The create link appears only when the lowest bit of AllowedChildren is set. For
            ' example, 3 And 1 = 1 shows it, while 2 And 1 = 0 hides it. Nothing as a value hides
            ' it too.
            If CurrentContent.AllowedChildren.HasValue AndAlso (CInt(CurrentContent.AllowedChildren.Value) And 1) = 1 Then
                CreateItem = New MenuItem
                With CreateItem
                    .Text = Resources.incentive.CreateSubArticle
                    ' The editor is addressed by the current page's slug, with action=add.
                    .Url = String.Format("{0}pages/editpage.aspx?id={1}&action=add", PathHelper.RootUrl, CurrentContent.Slug)
                End With
                menu.Items.Add(CreateItem)
            End If
        End If

        'Parent back button
        If CurrentContent.Parent Is Nothing Then
            ' Top-level content has no parent, so the back link is removed rather than left
            ' pointing nowhere.
            anchorBack.Visible = False
        Else
            anchorBack.HRef = CurrentContent.Parent.Url
        End If

        ' load pages
        LoadPages(0)
    End Sub

    Private Sub LoadPages(ByVal intPageIndex As Integer)

        Dim colContent As PagedList(Of Content)
        Dim colSortItems As List(Of SortItem) = Nothing
        Dim intTotalItems As Integer
        colContent = Nothing

        ' An empty or missing setting leaves colSortItems as Nothing, so GetChildren is called
        ' without a sort list.
        If Not String.IsNullOrEmpty(SettingsManager.Get("general.sortsubpages", "")) Then
            colSortItems = New List(Of SortItem)
            colSortItems.Add(ContentHelper.GetArticlesSortOrder(SettingsManager.Get("general.sortsubpages", "")))
        End If

        ' The page index is zero-based. Only Article children are requested, and at most
        ' m_intPageSize of them per call.
        colContent = ContentManager.GetChildren(CurrentContent.ID, ContentType.Article, intPageIndex, m_intPageSize, intTotalItems, colSortItems)
        If colContent.Count = 0 Then
            pInfo.Visible = True
            ' Binding with no data source clears any rows left from an earlier bind in the same
            ' request.
            repItems.DataBind()
        Else
            With repItems
                .PageDataSource = colContent
                .DataBind()
            End With
        End If

        'Paging navigation
        If colContent.ItemCount > m_intPageSize Then
            ' Navigation appears only when the total exceeds one page. For example, with ItemCount
            ' 45 and index 1, the text covers items 21 to 40 (1*20+1 and 1*20+20). Index 2 gives
            ' 41 to 45.
            divNav.Visible = True
            ' Stores the shown index so that Navigate_OnCommand can step from it on the next
            ' postback.
            hdnPageIndex.Value = intPageIndex.ToString()
            lnkPrevious.Enabled = colContent.HasPreviousPage
            lnkNext.Enabled = colContent.HasNextPage
            lblResultCount.Text = String.Format(Resources.incentive.ReturnedItemsCount, colContent.ItemCount, intPageIndex * m_intPageSize + 1, intPageIndex * m_intPageSize + colContent.Count)
        End If
    End Sub

    ''' <summary>
    ''' Pages navigate
    ''' </summary>
    Protected Sub Navigate_OnCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        Dim intPageIndex As Integer
        ' If the hidden value does not parse, intPageIndex stays 0.
        Integer.TryParse(hdnPageIndex.Value, intPageIndex)
        ' Any sender other than lnkNext is treated as "previous". Staying within range depends on
        ' the links having been disabled through HasPreviousPage and HasNextPage.
        If CType(sender, LinkButton).ID = "lnkNext" Then
            LoadPages(intPageIndex + 1)
        Else
            LoadPages(intPageIndex - 1)
        End If
    End Sub

    ''' <summary>
    ''' Sets subpage info
    ''' </summary>
    Private Sub repItems_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repItems.ItemDataBound
        If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim ContentItem As Content = CType(e.Item.DataItem, Content)
            With CType(e.Item.FindControl("anchorLink"), HtmlAnchor)
                .InnerText = ContentItem.Title
                ' The lower-cased content type becomes the CSS class, for example "article".
                .Attributes.Add("class", ContentItem.Type.ToString().ToLower())
                .HRef = ContentItem.Url
            End With
            ' The byline is built by PageHelper.GetChangedBy from the creator and creation time.
            ' It is set as raw HTML.
            CType(e.Item.FindControl("divByline"), HtmlGenericControl).InnerHtml = PageHelper.GetChangedBy(ContentItem.CreatedBy, ContentItem.CreatedName, ContentItem.Created)
        End If
    End Sub
End Class
End Namespace
