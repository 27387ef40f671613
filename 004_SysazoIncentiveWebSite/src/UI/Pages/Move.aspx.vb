' Lets a signed-in user with write access move or copy the current wiki article or child blog
' entry so that it sits beneath another page picked from search results. OnPreInit rejects
' anonymous users and unsupported content before anything renders. OnLoad then decides from delete
' access and content type whether move, copy or both are offered. Search and its pager links fill
' a repeater with plain radio inputs that share the name radDestinationID. btnSave_Click reads
' that posted value, checks create access on the target and that the target is neither the source
' nor below it, calls ContentManager and redirects. The search hit total is carried between
' postbacks in hdnHitCount.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Web.Site.Resources
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.Site.UI.MasterPages
Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Content = Sysazo.Incentive.Model.Content
Imports Sysazo.Incentive.Collections
Imports Sysazo.Incentive.Extensions

Namespace UI.Pages

    Public Class MovePage
        Inherits PageBase

#Region " Web Form Designer Generated Code "

        Protected WithEvents ctlForm As FormBody
        Protected WithEvents ctlUpd1 As UpdatePanel
        Protected WithEvents lblAction As FormBodyItem
        Protected WithEvents radMove As UI.Controls.RadioButton
        Protected WithEvents radCopy As UI.Controls.RadioButton
        Protected WithEvents lblCopySubPages As FormBodyItem
        Protected WithEvents ctlCopySubPages As TFSelector
        Protected WithEvents lblResetAccess As FormBodyItem
        Protected WithEvents ctlResetAccess As TFSelector
        Protected WithEvents lblSelectDestination As FormBodyItem
        Protected WithEvents pnlSearch As UI.Controls.Panel
        Protected WithEvents wm As AjaxControlToolkit.TextBoxWatermarkExtender
        Protected WithEvents txtQuery As UI.Controls.TextBox
        Protected WithEvents btnSearch As UI.Controls.ImageButton
        Protected WithEvents hdnHitCount As HiddenField
        Protected WithEvents repResult As UI.Controls.Repeater
        Protected WithEvents divNavigation As HtmlControls.HtmlGenericControl
        Protected WithEvents lnkPrevious As LinkButton
        Protected WithEvents lnkNext As LinkButton
        Protected WithEvents btnSave As UI.Controls.Button
        Protected WithEvents lnkCancel As UI.Controls.Anchor


#End Region

        ''' <summary>
        ''' Used as the page size of both the search query and the repeater, so the two agree on
        ''' where each page starts and ends.
        ''' </summary>
        Private m_intPageSize As Integer = 10

        'Description:   Raised before page is initalised. Page access will be checked.
        'Arguments:     EventArgs instance containing the event data
        'Returns:       Void
        Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
            MyBase.OnPreInit(e)

            ' Write access is checked before the user and content-type checks below.
            CheckPageAccess(AccessMask.Write)

            Dim intUserID As Integer = UserManager.CurrentUser.ID

            ' Passes only when the user ID is not -1 and the content is either an article or a
            ' blog entry that has a parent. A top-level blog, which has no parent, and every other
            ' content type throw.
            If intUserID.Equals(-1) OrElse _
            ((CurrentContent.Type <> Model.ContentType.Article AndAlso CurrentContent.Type <> Model.ContentType.Blog) OrElse _
            (CurrentContent.Type = Model.ContentType.Blog AndAlso CurrentContent.Parent Is Nothing)) Then
                Throw New Exception("You do not have access to this page.")
            End If

            'Select correct tab in main menu and set css
            Dim objMaster As MasterPages.site = Me.Master
            If CurrentContent.Type = Model.ContentType.Article Then
                objMaster.SelectedMenu = "wiki"
            Else
                objMaster.SelectedMenu = "blog"
            End If
            objMaster.HelpID = "move"
            objMaster.BodyCssClass = "settings move"

        End Sub

        'Description:   Raised when page loads. 
        'Arguments:     EventArgs instance containing the event data
        'Returns:       Void
        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            MyBase.OnLoad(e)
            ' Set only on the first request, because view state keeps these values on postbacks.
            If Not Page.IsPostBack Then
                Me.btnSearch.ImageUrl = ThemeManager.GetUrl("img/go-small.gif")
                Dim blnShowSearchPanel As Boolean
                ' Without delete access the move option is hidden and copy is forced, since moving
                ' would remove the page from its current place.
                If Not ContentManager.HasAccess(CurrentContent.ID, AccessMask.Delete) Then
                    lblAction.Visible = False
                    radCopy.Checked = True
                    blnShowSearchPanel = False
                    ' The title is cut to 30 characters by Ellipsis and wrapped in double quotes
                    ' before it is placed in the resource format.
                    ctlForm.Title = String.Format(Resources.incentive.CopyPageTitle, String.Format("""{0}""", CurrentContent.Title.Ellipsis(30)))
                    ctlForm.Description = Resources.incentive.CopyPageDescription
                ElseIf CurrentContent.Type = Model.ContentType.Blog Then
                    lblAction.Visible = False
                    radMove.Checked = True
                    blnShowSearchPanel = True
                    ctlForm.Title = String.Format(Resources.incentive.MovePageTitle, String.Format("""{0}""", CurrentContent.Title.Ellipsis(30)))
                    ctlForm.Description = Resources.incentive.MovePageDescription
                Else
                    blnShowSearchPanel = True
                    ctlForm.Title = String.Format(Resources.incentive.MoveOrCopyPageTitle, String.Format("""{0}""", CurrentContent.Title.Ellipsis(30)))
                    ctlForm.Description = Resources.incentive.MoveOrCopyPageDescription
                End If
                lnkCancel.HRef = CurrentContent.Url
            End If
        End Sub

        Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
            Dim objCopy As Content = Nothing
            Dim copiedPage As Content
            Dim strDestination As String
            'Validate destination
            strDestination = Request.Form("radDestinationID")

            If String.IsNullOrEmpty(strDestination) Then
                Me.DisplayMessage(Resources.incentive.SelectDestinationPage)
                Exit Sub
            Else
                ' If no page is found for the ID, the handler ends without showing a message.
                copiedPage = ContentManager.Get(Integer.Parse(strDestination))
                'Process move or copy
                If copiedPage IsNot Nothing Then
                    ' Create access on the destination is required for both move and copy.
                    If Not ContentManager.HasAccess(copiedPage.ID, AccessMask.Create) Then
                        Me.DisplayMessage(Resources.incentive.NoCreateAccessForSubPages)
                        Exit Sub
                    End If
                    If radCopy.Checked Then
                        Try
                            ' The self or descendant check runs only when subpages are copied. A
                            ' flat copy may be placed under the page itself.
                            If ctlCopySubPages.Selected Then
                                If Not ValidateSourcePage(CurrentContent, copiedPage) Then
                                    Me.DisplayMessage(Resources.incentive.CannotRecursivelyCopy)
                                    Exit Sub
                                End If
                            End If
                            ' objCopy is assigned only when Copy succeeds. The Catch exits, so the
                            ' redirect below runs only after a successful copy.
                            objCopy = ContentManager.Copy(CurrentContent.ID, copiedPage.ID, ctlCopySubPages.Selected, ctlResetAccess.Selected)
                        Catch ex As Exception
                            Me.DisplayMessage(ex.Message)
                            Exit Sub
                        End Try
                        Response.Redirect(objCopy.Url)
                    Else
                        Try
                            ' A move is always checked, because the page cannot be placed beneath
                            ' itself or any of its own subpages.
                            If Not ValidateSourcePage(CurrentContent, copiedPage) Then
                                Me.DisplayMessage(Resources.incentive.CannotMoveBelowItSelf)
                                Exit Sub
                            Else
                                ContentManager.Move(CurrentContent.ID, copiedPage.ID)
                            End If

                        Catch ex As Exception
                            Me.DisplayMessage(ex.Message)
                            Exit Sub
                        End Try
                        ' Redirects to the URL held by CurrentContent once the move has completed.
                        Response.Redirect(CurrentContent.Url)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Walks upward from the destination through Parent until it reaches Nothing, and fails if
        ''' the source appears anywhere on that chain. Example: source 5, destination 9 with chain
        ''' 9→7→5 returns False when it reaches 5.
        ''' </summary>
        Private Function ValidateSourcePage(ByVal objSourcePage As Content, ByVal objDestinationPage As Content) As Boolean
            If objSourcePage.ID = objDestinationPage.ID Then
                Return False
            End If

            Dim objDestinationParent As Content = objDestinationPage

            While objDestinationParent IsNot Nothing
                If objDestinationParent.ID = objSourcePage.ID Then
                    Return False
                End If
                objDestinationParent = objDestinationParent.Parent
            End While

            Return True
        End Function

        ''' <summary>
        ''' Searches articles only. The known total from the previous search is passed back in
        ''' through Count, so later pages reuse it.
        ''' </summary>
        Private Sub Search(ByVal intPageIndex As Integer, ByVal strFilter As String)
            Dim objQuery As New Query()
            With objQuery
                .Text = strFilter
                .ContentType = Model.ContentType.Article
                .PageIndex = intPageIndex
                .PageSize = m_intPageSize
                ' TryParse writes 0 when the field is empty, as it is after btnSearch_Click. VB
                ' copies the ByRef result back into the Count property.
                Integer.TryParse(hdnHitCount.Value, .Count)
            End With
            Dim objResult As PagedList(Of Content) = ContentManager.Search(objQuery)
            ' Stores the total so that the next pager click can send it back to Search.
            hdnHitCount.Value = objResult.ItemCount.ToString
            With repResult
                .PageSize = m_intPageSize
                .PageDataSource = objResult
                .DataBind()
            End With
            ' Decided from the query's Count rather than from objResult.ItemCount. The
            ' CommandArguments hold the neighbouring indexes, e.g. on page 2 previous is 1 and
            ' next is 3. HasPreviousPage and HasNextPage disable the links that would go out of
            ' range.
            If objQuery.Count > 0 Then
                divNavigation.Visible = True
                lnkPrevious.CommandArgument = (intPageIndex - 1).ToString
                lnkNext.CommandArgument = (intPageIndex + 1).ToString

                lnkPrevious.Enabled = objResult.HasPreviousPage
                lnkNext.Enabled = objResult.HasNextPage
            Else
                divNavigation.Visible = False
            End If
        End Sub

        ''' <summary>
        ''' The subpage and reset-access options apply only to copying, so they are shown only while
        ''' copy is checked.
        ''' </summary>
        Protected Sub MoveOrCopy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            lblCopySubPages.Visible = radCopy.Checked
            lblResetAccess.Visible = radCopy.Checked
        End Sub

        ''' <summary>
        ''' Builds each destination row. A result that has a parent is labelled by the title of
        ''' Parents(0). If the stored page's direct parent is a different page, a prefix is added.
        ''' Example: Parents(0) is "Home" and the direct parent is "Docs", giving "Home / ... / Docs
        ''' / ". When the direct parent is Parents(0) itself, no prefix is shown.
        ''' </summary>
        Private Sub repResult_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repResult.ItemDataBound
            Dim strParent As String = ""
            ' Header, footer and separator items carry no data item and are skipped.
            If e.Item.ItemType = ListItemType.AlternatingItem OrElse e.Item.ItemType = ListItemType.Item Then
                Dim objContent As Content = CType(e.Item.DataItem, Content)
                Dim strTitle As String
                If objContent.Parent IsNot Nothing Then
                    Dim objParent As Content = objContent.Parents(0)
                    strTitle = objParent.Title
                    ' Render a parent page link
                    Dim objStoredContent As Content = ContentManager.Get(objContent.ID)
                    If objStoredContent IsNot Nothing AndAlso objStoredContent.Parent IsNot Nothing Then
                        If Not objStoredContent.Parent.ID.Equals(objParent.ID) Then
                            strParent = objStoredContent.Parent.Title
                        End If
                    End If
                Else
                    strTitle = objContent.Title
                End If

                If Not String.IsNullOrEmpty(strParent) Then
                    strParent = String.Format("{0} / ... / {1} / ", strTitle, strParent)
                End If

                ' Written as raw HTML so that every radio in every repeater item has the same
                ' name, radDestinationID, and the browser lets only one be picked. Server controls
                ' would get per-item names. Both titles are HTML-encoded, and the ID is numeric.
                CType(e.Item.FindControl("spanRadio"), HtmlControls.HtmlGenericControl).InnerHtml = String.Format("<input type=""radio"" id=""rad{0}"" name=""radDestinationID"" value=""{0}"" /><span class=""parentpage"">{2}</span><label for=""rad{0}"">{1}</label><br />", objContent.ID, Server.HtmlEncode(objContent.Title), Server.HtmlEncode(strParent))
            End If

        End Sub

        Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSearch.Click
            ' A new search always starts at page index 0, with no total carried over.
            hdnHitCount.Value = String.Empty
            Search(0, txtQuery.Text)
        End Sub

        Protected Sub Navigate_OnClick(ByVal sender As Object, ByVal e As EventArgs)
            Dim intPageIndex As Integer
            ' If the argument is not a number, TryParse leaves the index at 0, which is the first
            ' page.
            Integer.TryParse(CType(sender, LinkButton).CommandArgument, intPageIndex)
            Search(intPageIndex, txtQuery.Text)
        End Sub

    End Class
End Namespace
