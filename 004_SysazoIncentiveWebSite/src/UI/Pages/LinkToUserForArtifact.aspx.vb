Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Extensions
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Collections

Namespace UI.Pages

  ''' <summary>
  ''' Lets the user search for users. Clicking a result inserts a link built from the user's profile
  ''' slug into the parent editor.
  ''' </summary>
  Public Class LinkToUser
    Inherits PageBase


    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents lnkCss As System.Web.UI.HtmlControls.HtmlLink
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ctlSM As System.Web.UI.ScriptManager
    Protected WithEvents ctlUpd1 As UpdatePanel
    Protected WithEvents pnlSearch As System.Web.UI.WebControls.Panel
    Protected WithEvents txtQuery As Sysazo.Incentive.Web.Site.UI.Controls.TextBox
    Protected WithEvents lnkSearch As System.Web.UI.WebControls.LinkButton
    Protected WithEvents repItems As Sysazo.Incentive.Web.Site.UI.Controls.Repeater

    Protected WithEvents liNoResult As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lnkPrevious As System.Web.UI.WebControls.LinkButton
    Protected WithEvents lnkNext As System.Web.UI.WebControls.LinkButton

    ''' <summary>
    ''' Passed both to UserManager.Search and to the repeater's PageSize, so the two agree on page
    ''' length.
    ''' </summary>
    Private Const m_intPageSize As Integer = 10


    Protected Overrides Sub OnInit(ByVal e As EventArgs)

      MyBase.OnInit(e)

      lnkCss.Href = String.Format("{0}incentive.css", Sysazo.Incentive.Web.UI.Managers.ThemeManager.CurrentThemeUrl)

      ' The first request prefills the box from selectedtext and searches page 0. Postbacks search
      ' through lnkSearch_Click or Navigate_OnClick instead.
      If Not Page.IsPostBack Then
        txtQuery.Text = Request.QueryString("selectedtext")
        Search(txtQuery.Text, 0)
      End If

      ' Focus is requested on every request, postbacks included.
      txtQuery.Focus()

      'ugly startup script hack to make sure menu selector is doing what its supposed to do
      If Not Page.ClientScript.IsStartupScriptRegistered("menuselectorscript") AndAlso Request.Browser.Browser.ToLower() = "ie" Then
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "menuselectorscript", "StartupScript('divResultItems');", True)
      End If

    End Sub

    Private Sub repItems_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repItems.ItemDataBound

      If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then

        Dim objUser As User = DirectCast(e.Item.DataItem, User)
        ' A user without a profile gets an empty slug, so the insert call still receives a string.
        Dim strSlug As String = ""
        If Not objUser.Profile Is Nothing Then
          strSlug = objUser.Profile.Slug
        End If

        Dim objAnchor As HtmlControls.HtmlAnchor = DirectCast(e.Item.FindControl("anchorItem"), HtmlControls.HtmlAnchor)

        ' The name is shortened to 40 characters and then HTML-encoded, so markup in a name shows
        ' as text.
        objAnchor.InnerHtml = HttpUtility.HtmlEncode(objUser.Name.Ellipsis(40))
        ' The full name, not the shortened one, is JavaScript-encoded, so quotes in it cannot end
        ' the string literal.
        objAnchor.Attributes.Item("onclick") = String.Format("window.parent.TextEditor_InsertLinkToUser('{0}', '{1}');", strSlug, HttpUtility.JavaScriptStringEncode(objUser.Name))
        objAnchor = Nothing

      End If

    End Sub

    Private Sub Search(ByVal strQuery As String, ByVal intPageIndex As Integer)
      Dim intPageCount As Integer
      ' Fetches page intPageIndex of the matches. The returned list's paging flags drive the
      ' navigation buttons below.
      Dim pgUserList As PagedList(Of User) = UserManager.Search(strQuery, intPageIndex, m_intPageSize, intPageCount)

      With repItems
        .PageSize = m_intPageSize
        .PageDataSource = pgUserList
        .DataBind()
      End With

      liNoResult.Visible = pgUserList.Count.Equals(0)


      ' On page 2, for example, previous carries "1" and next carries "3". Each is enabled only if
      ' that page exists.
      lnkPrevious.CommandArgument = (intPageIndex - 1).ToString()
      lnkNext.CommandArgument = (intPageIndex + 1).ToString()

      lnkPrevious.Enabled = pgUserList.HasPreviousPage
      lnkNext.Enabled = pgUserList.HasNextPage

    End Sub

    Private Sub lnkSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkSearch.Click

      ' A new search always starts again at page 0.
      Search(txtQuery.Text, 0)

    End Sub


    Protected Sub Navigate_OnClick(ByVal sender As Object, ByVal e As System.EventArgs)

      Dim intIndex As Integer
      ' Paging reuses the current text box contents, so a query edited without pressing search is
      ' paged as the new query. An argument that does not parse gives page 0.
      Int32.TryParse(DirectCast(sender, LinkButton).CommandArgument, intIndex)

      Search(txtQuery.Text, intIndex)

    End Sub

  End Class
End Namespace
