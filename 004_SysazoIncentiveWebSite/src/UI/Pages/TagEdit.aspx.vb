' Lets a user edit the tag list of the current content item as comma-separated text, with a
' clickable tag cloud as a shortcut for adding tags. Access and master-page menu are settled in
' OnPreInit. OnInit fills the form only on the first request but rebuilds the cloud on every
' request. Cloud links append to the text box without duplicates. Saving validates every parsed
' tag before any change is written.
Option Strict On
Option Explicit On 

Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.Helper
Imports Sysazo.Incentive.Web.Site.UI.MasterPages

Imports Sysazo.Incentive.Extensions

Namespace UI.Pages
    Public Class TagEdit
        Inherits PageBase

        Private m_intMin As Integer = Integer.MaxValue
        Private m_intMax As Integer
        Private m_intDistribution As Double

        Protected Overrides Sub OnPreInit(ByVal e As EventArgs)
            MyBase.OnPreInit(e)

            ' Runs before the master-page setup, so the access check comes first.
            CheckPageAccess(AccessMask.Write)

            Dim m As MasterPages.site = CType(Me.Master, MasterPages.site)
            ' Articles highlight the wiki menu, and every other content type highlights the blog
            ' menu.
            If CurrentContent.Type = Model.ContentType.Article Then
                m.SelectedMenu = "wiki"
            Else
                m.SelectedMenu = "blog"
            End If
            m.BodyCssClass = "settings tag"
            m.HelpID = "tagedit"
        End Sub

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)

            If Not Page.IsPostBack Then
                ' The title is shortened to 40 characters so long content titles don't break the
                ' form heading.
                ctlForm.Title = String.Format(Resources.incentive.TagsRelatedTo, CurrentContent.Title.Ellipsis(40))
                lnkCancel.HRef = CurrentContent.Url
                txtTags.Text = Join(CurrentContent.Tags.ToArray(), ", ")
            End If

            ' Called on postbacks as well, so the cloud's link buttons are rebuilt on each request
            ' and not only when the text box is first filled.
            LoadTags()
        End Sub

        Private Sub LoadTags()
            Dim cntTop As Sysazo.Incentive.Model.Content = GetTopArticle()
            ' With no top article there is nothing to build a cloud from, so the repeater stays
            ' unbound.
            If cntTop Is Nothing Then Return

            Dim strSpace As String
            If cntTop.Type = Model.ContentType.Post Then
                strSpace = "blog"
            Else
                strSpace = "space"
            End If

            ' Asks for the cloud of the top content ID, passing 100 and name ordering.
            Dim lstTags As IList(Of Tag) = TagManager.GetTagCloud(cntTop.ID, 100, TagSortOrder.Name)
            If lstTags.Count > 0 Then
                repTags.DataSource = lstTags
                repTags.DataBind()
            Else
                divTagInfo.Visible = True
                divTagInfo.InnerHtml = Resources.incentive.NoItemsToDisplay
            End If
        End Sub

        Private Sub repTags_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repTags.ItemDataBound
            ' Header, footer and separator rows have no data item, so only data rows are filled.
            If e.Item.ItemType = ListItemType.AlternatingItem OrElse e.Item.ItemType = ListItemType.Item Then
                Dim t As Tag = CType(e.Item.DataItem, Tag)
                With CType(e.Item.FindControl("lnkTag"), LinkButton)
                    .Text = t.Name
                    .ToolTip = String.Format(Resources.incentive.NumberOfPosts, t.Count.ToString())
                    ' The weight picks a style class, for example weight 3 gives "tag3".
                    .CssClass = String.Format("tag{0}", t.Weight)
                    ' Carries the tag name to lnkTagCloud_Click.
                    .CommandArgument = t.Name
                End With
            End If
        End Sub

        Protected Sub lnkTagCloud_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim strTag As String = CType(sender, LinkButton).CommandArgument
            ' Spaces are stripped, case is ignored and commas wrap both sides so only whole
            ' entries match; with "Foo, bar" the text becomes ",foo,bar," and clicking "Bar" finds
            ' ",bar,", so nothing is appended.
            If ("," & txtTags.Text & ",").Replace(" ", "").ToLower().IndexOf(("," & strTag & ",").ToLower()) = -1 Then
                ' An empty box takes the tag alone so the list doesn't start with a separator.
                If String.IsNullOrEmpty(txtTags.Text) Then
                    txtTags.Text = strTag
                Else
                    txtTags.Text &= ", " & strTag
                End If
            End If
        End Sub

        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
            Dim lstTags As List(Of String) = PageHelper.GetTags(txtTags.Text)
            For Each t As String In lstTags
                ' One invalid tag stops the save before the content is touched.
                If Not PageHelper.IsTagValid(t) Then
                    DisplayMessage(Resources.incentive.InvalidTagCharacter, True)
                    Return
                End If
            Next

            CurrentContent.Tags = lstTags
            ContentManager.Update(CurrentContent, False)
            Response.Redirect(CurrentContent.Url)
        End Sub

    End Class
End Namespace
