' Shows the mail queue as a paged list of 15 items for users who pass the "maillog" policy check,
' and lets them reset the send status of the mails or delete them, either all at once or one by
' one. Each action calls MailQueueManager and then rebuilds the list with PopulateList. After the
' action the list returns to page 0, while the navigation panel moves between pages. Row buttons
' get the item ID in ItemDataBound, and their click handlers read it back.
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Collections
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace UI.Pages
Public Class MailQueuePage
    Inherits PageBase

#Region "Fields"

    ''' <summary>
    ''' Used both for the query and for the repeater and navigation panel, so the three page sizes
    ''' match.
    ''' </summary>
    Private Const m_intPageSize As Integer = 15

#End Region

#Region "Control Methods"

    Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
        MyBase.OnPreInit(e)

        Dim objMaster As MasterPageBase = Master
        objMaster.SelectedMenu = "settings"
        objMaster.BodyCssClass = "settings mailqueue"
        objMaster.HelpID = "mailqueue"

        ' Runs before any control is built, so users without the policy never reach the list.
        CheckPolicy("maillog")
    End Sub


    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)

        ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.MailLog, Nothing)

        ctlNavPanel.PageSize = m_intPageSize

        ' Single quotes are escaped so the text stays inside the JavaScript string; "{{" and "}}"
        ' give literal braces in String.Format. Returning false cancels the postback.
        btnResetStatus.OnClientClick = String.Format("if (!window.confirm('{0}')) {{return false;}} ", Resources.incentive.ResetMailStatusQuestion.Replace("'", "\'"))
        btnDeleteMail.OnClientClick = String.Format("if (!window.confirm('{0}')) {{return false;}}", Resources.incentive.DeleteAllMailQuestion.Replace("'", "\'"))
        btnCancel.OnClientClick = String.Format("window.location.href = '{0}settings';return false;", PathHelper.RootUrl)

        ' Only on the first request; postbacks rebuild the list in the event handlers.
        If Not Page.IsPostBack Then PopulateList()
    End Sub

#End Region

#Region "Methods"

    Private Sub PopulateList(Optional ByVal intPageIndex As Integer = 0)
        Dim objList As PagedList(Of MailQueue) = MailQueueManager.Get(intPageIndex, m_intPageSize)

        ' With no items the result block is hidden and a "nothing to display" message is shown
        ' instead.
        If objList.Count > 0 Then
            With repList
                .PageSize = m_intPageSize
                .PageDataSource = objList
                .DataBind()
            End With
            divResult.Visible = True
            divResultInfo.Visible = False
        Else
            divResult.Visible = False
            divResultInfo.Visible = True
            divResultInfo.InnerHtml = Resources.incentive.NoItemsToDisplay
        End If


        ' Runs even when the list is empty, so the navigation reflects the total count from
        ' ItemCount.
        ctlNavPanel.SetNavigation(intPageIndex, objList.ItemCount)
    End Sub

    Protected Function GetStatusMessage(ByVal objMailQueueItem As MailQueue) As String
        ' Status 0 shows a "waiting to send" text; any other status shows the stored message.
        If objMailQueueItem.Status = 0 Then
            Return Resources.incentive.WaitingToSend
        Else
            Return objMailQueueItem.StatusMessage
        End If
    End Function

    Private Sub btnResetStatus_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnResetStatus.Click
        ' Nothing in place of an item ID is the bulk form of the call that the row button makes
        ' with one ID.
        MailQueueManager.ResetStatus(Nothing)
        PopulateList()
    End Sub

    Private Sub btnDeleteMail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteMail.Click
        MailQueueManager.Remove(Nothing)
        PopulateList()
    End Sub

    Private Sub ctlNavPanel_NavigationChanged(ByVal PageIndex As Integer) Handles ctlNavPanel.NavigationChanged
        PopulateList(PageIndex)
    End Sub

    Private Sub repList_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repList.ItemDataBound
        ' Header, footer and separator rows carry no mail item, so they are skipped.
        If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim objMailItem As MailQueue = e.Item.DataItem

            With DirectCast(e.Item.FindControl("btnReset"), LinkButton)
                .CommandArgument = objMailItem.ID.ToString
                .ToolTip = Resources.incentive.ResetMailStatus
            End With

            With DirectCast(e.Item.FindControl("btnDelete"), LinkButton)
                .CommandArgument = objMailItem.ID.ToString
                .ToolTip = Resources.incentive.DeleteMailFromQueue
                ' Returning the confirm result cancels the click when the user declines.
                .Attributes.Add("onclick", "return window.confirm('" & Resources.incentive.DeleteMailFromQueueQuestion.Replace("'", "\'") & "');")
            End With
        End If
    End Sub

    Protected Sub btnReset_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Parses the ID stored as CommandArgument in repList_ItemDataBound.
        MailQueueManager.ResetStatus(Integer.Parse(DirectCast(sender, LinkButton).CommandArgument))
        PopulateList()
    End Sub

    Protected Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs)
        MailQueueManager.Remove(Integer.Parse(DirectCast(sender, LinkButton).CommandArgument))
        PopulateList()
    End Sub

#End Region

End Class
End Namespace
