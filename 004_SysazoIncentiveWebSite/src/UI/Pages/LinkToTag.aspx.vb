Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Model
Imports Content = Sysazo.Incentive.Model.Content
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.Site.UI.Controls

Namespace UI.Pages
  ''' <summary>
  ''' Shows a tag cloud whose click inserts a tag link into the parent editor. The radio list picks
  ''' which set of tags is shown.
  ''' </summary>
  Public Class LinkToTag
    Inherits PageBase

    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents lnkCss As System.Web.UI.HtmlControls.HtmlLink
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ctlSM As System.Web.UI.ScriptManager
    Protected WithEvents ctlUpd1 As System.Web.UI.UpdatePanel

    Protected WithEvents ctlTarget As System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents ctrlTagCloud As Sysazo.Incentive.Web.Site.UI.Controls.TagCloud


    ''' <summary>
    ''' Holds the ID from the query string, replaced by the ID of the content's first parent when it
    ''' has one. Only option 0 of LoadTags uses it.
    ''' </summary>
    Private m_intID As Integer

    Protected Overrides Sub OnInit(ByVal e As EventArgs)

      Dim strSelectedText As String = Request.QueryString("selectedtext")
      Dim objContent As Content = Nothing

      MyBase.OnInit(e)

      ' If id does not parse, m_intID is 0 and objContent stays Nothing, so the parent lookup
      ' below is skipped.
      If Int32.TryParse(Request.QueryString("id"), m_intID) Then
        objContent = ContentManager.Get(m_intID)
        m_intID = objContent.ID
      End If

      If Not objContent Is Nothing Then
        Dim arrParents As IList(Of Content) = objContent.Parents
        ' Tags come from the first parent. For example, content 42 with parent 7 leaves m_intID at
        ' 7.
        If arrParents.Count > 0 Then
          objContent = arrParents(0)
        End If
        m_intID = objContent.ID
      End If


      ' On first load option 0 is selected and the cloud is built. Later choices go through
      ' ctlTarget_SelectedIndexChanged.
      If Not Page.IsPostBack Then
          ctlTarget.SelectedIndex = 0
          ' {0} is left unformatted in the string. The selected index is appended as the second
          ' argument, so the editor is told which option was chosen.
          ctrlTagCloud.OnClientClick = "window.parent.TextEditor_InsertLinkToTag('{0}', " & ctlTarget.SelectedIndex & ");"
          LoadTags()
      End If

      lnkCss.Href = String.Format("{0}incentive.css", Sysazo.Incentive.Web.UI.Managers.ThemeManager.CurrentThemeUrl)

    End Sub

    Private Sub ctlTarget_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlTarget.SelectedIndexChanged
      ' The click script is rebuilt with the new index before reloading, so inserted links match
      ' the current option.
      ctrlTagCloud.OnClientClick = "window.parent.TextEditor_InsertLinkToTag('{0}', " & ctlTarget.SelectedIndex & ");"
      LoadTags()
    End Sub

    Private Sub LoadTags()

      ' Left null for options 1 and 2, so those clouds are not tied to the current content.
      Dim intID As Nullable(Of Integer)
      intID = Nothing

      ' Option 0 limits tags to m_intID. Options 1 and 2 pass no ID and filter by post or comment
      ' type. Any other index loads nothing.
      Select Case ctlTarget.SelectedIndex
        Case 0
          ctrlTagCloud.LoadTags(TagManager.GetTagCloud(m_intID, 50, TagSortOrder.Name))
        Case 1
          ctrlTagCloud.LoadTags(TagManager.GetTagCloud(intID, 50, TagSortOrder.Name, Model.ContentType.Post))
        Case 2
          ctrlTagCloud.LoadTags(TagManager.GetTagCloud(intID, 50, TagSortOrder.Name, Model.ContentType.Comment))
      End Select
    End Sub

  End Class
End Namespace
