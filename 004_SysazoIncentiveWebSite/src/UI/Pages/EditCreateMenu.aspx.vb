' Lets an administrator choose which child content types and custom page templates can be created
' under the current article, applying the choice to this page, this page and its sub pages, or
' only its sub pages. The load handler fills one checkbox list with the two type flags and the
' wiki-compatible templates, marking those currently allowed. The save handler reads the list
' back, telling items apart by the template prefix, and hands the combined flags and template list
' to the content manager. AddItem and RemoveItem do the flag arithmetic, and ChangeState drives
' the check-all and uncheck-all buttons.
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports System.Collections.Generic
Imports System.Linq
Imports System.Web.UI.WebControls

Namespace UI.Pages

  Partial Public Class EditCreateMenu
    Inherits PageBase

#Region " Fields "
    ''' <summary>
    ''' Prefixed to template item values so the save handler can tell template items from content
    ''' type items.
    ''' </summary>
    Private Const m_strTemplatePrefix As String = "customtemplate"
#End Region

#Region " Overrides "
    Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)

      MyBase.OnPreInit(e)

      ' Only article content reaches the rest of the page; any other type stops the request here.
      If Me.CurrentContent.Type <> Model.ContentType.Article Then Throw New Exception("Current content type is not applicable.")

      With CType(Master, MasterPageBase)
        If Me.CurrentContent.Type = Model.ContentType.Blog Then
          .SelectedMenu = "blog"
        Else
          .SelectedMenu = "wiki"
        End If
        .BodyCssClass = "settings"
        .HelpID = "editcreatemenu"
      End With

      CheckPageAccess(AccessMask.Administer)

    End Sub

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)

      MyBase.OnInit(e)

      ctlForm.Title = String.Format(Resources.incentive.CustomizeCreateMenuTitle, Me.CurrentContent.Title)

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

      ' GetValueOrDefault yields zero flags when nothing has been set, so neither type item starts
      ' checked.
      Dim curTypes As ContentType = Me.CurrentContent.AllowedChildren.GetValueOrDefault()

      MyBase.OnLoad(e)

      If Not Me.Page.IsPostBack Then

        ' Without child articles there is nothing below this page to apply settings to, so the
        ' scope choice is hidden.
        If ContentManager.GetChildren(CurrentContent.ID, Model.ContentType.Article).Count = 0 Then
          ctlApplyOn.Visible = False
        End If

        btnCancel.HRef = CurrentContent.Url

        Dim litm As ListItem

        litm = New ListItem(Resources.incentive.Article,
                            Model.ContentType.Article.GetHashCode().ToString)
        If Not ((curTypes And Model.ContentType.Article) = 0) Then
          litm.Selected = True
        End If
        Me.chkTemplate.Items.Add(litm)

        litm = New ListItem(Resources.incentive.Blog,
                            Model.ContentType.Blog.GetHashCode().ToString)
        If Not ((curTypes And Model.ContentType.Blog) = 0) Then
          litm.Selected = True
        End If
        Me.chkTemplate.Items.Add(litm)

        For Each cpdi As CustomPageManager.CustomPageDefinitionItem In CustomPage.Definitions.Values
          ' Keeps definitions with no type, or whose type contains "wiki" in any letter case.
          If cpdi.Type = "" OrElse cpdi.Type.ToLower.Contains("wiki") Then
            litm = New ListItem(CustomPage.GetName(cpdi.ID), m_strTemplatePrefix & cpdi.ID)
            If CurrentContent.AllowedTemplates.Contains(cpdi.ID) Then
              litm.Selected = True
            End If
            Me.chkTemplate.Items.Add(litm)
          End If
        Next

      End If

    End Sub
#End Region

#Region " Methods "
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

      Dim lstTemplates As New List(Of String)

      ' With no stored value this starts at zero, so only checked items end up set.
      Dim objTypes As ContentType = If(CurrentContent.AllowedChildren.HasValue, CurrentContent.AllowedChildren.Value, Nothing)

      For Each litm As ListItem In chkTemplate.Items

        If litm.Value.StartsWith(m_strTemplatePrefix) Then
          If litm.Selected Then
            ' Strips the prefix, turning "customtemplate12" into "12".
            lstTemplates.Add(litm.Value.Substring(m_strTemplatePrefix.Length, (litm.Value.Length - m_strTemplatePrefix.Length)))
          End If
        Else
          ' Unprefixed items carry a type flag; values matching neither case are ignored.
          Select Case Byte.Parse(litm.Value)
            Case Model.ContentType.Article
              If litm.Selected Then
                objTypes = AddItem(objTypes, Model.ContentType.Article)
              Else
                objTypes = RemoveItem(objTypes, Model.ContentType.Article)
              End If
            Case Model.ContentType.Blog
              If litm.Selected Then
                objTypes = AddItem(objTypes, Model.ContentType.Blog)
              Else
                objTypes = RemoveItem(objTypes, Model.ContentType.Blog)
              End If
          End Select
        End If 'litm.Value.StartsWith(m_strTemplatePrefix)

      Next  'Each litm As ListItem In chkTemplate.Items

      ' For example, selected IDs "3" and "7" become "3, 7".
      Dim strTemplates As String = String.Join(", ", lstTemplates.ToArray)
      If Me.radSubPages.Checked Then
        ' Sub pages only: each child page takes the settings with the pages below it, this page keeps its own.
        For Each objChild As Model.Content In ContentManager.GetChildren(CurrentContent.ID, Model.ContentType.Article)
          ContentManager.SetAllowedChildren(objChild.ID, True, objTypes, strTemplates)
        Next
      Else
        ' The second argument is true only when "this page and sub pages" is chosen.
        ContentManager.SetAllowedChildren(CurrentContent.ID, Me.radThisPageAndSubPages.Checked, objTypes, strTemplates)
      End If

      Me.Response.Redirect(Me.CurrentContent.Url)

    End Sub
    ''' <summary>
    ''' Clears the bits only when all of them are set, so Xor cannot switch on a missing bit:
    ''' current 3 minus 1 gives 2, while current 2 minus 1 stays 2.
    ''' </summary>
    Private Function RemoveItem(ByVal objCurrent As ContentType, ByVal objRemove As ContentType) As ContentType
      If ((objCurrent And objRemove) = objRemove) Then
        objCurrent = objCurrent Xor objRemove
      End If
      Return objCurrent
    End Function
    ''' <summary>
    ''' Or is idempotent, so the check only skips a no-op; current 2 plus 1 gives 3.
    ''' </summary>
    Private Function AddItem(ByVal objCurrent As ContentType, ByVal objAdd As ContentType) As ContentType
      If ((objCurrent And objAdd) <> objAdd) Then
        objCurrent = objCurrent Or objAdd
      End If
      Return objCurrent
    End Function
    Private Sub btnCheckAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheckAll.Click

      ChangeState(True)

    End Sub
    Private Sub btnUncheckAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUncheckAll.Click

      ChangeState(False)

    End Sub
    ''' <summary>
    ''' Changes type items and template items alike, and nothing is stored until Save is clicked.
    ''' </summary>
    Private Sub ChangeState(ByVal blnChecked As Boolean)

      For Each litm As ListItem In chkTemplate.Items
        litm.Selected = blnChecked
      Next litm

    End Sub
#End Region

  End Class

End Namespace
