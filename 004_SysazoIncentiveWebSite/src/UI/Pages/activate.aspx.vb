' Handles an account activation link. The user ID and guid come from the query string, and the
' Activate and Delete buttons act only when the guid matches the one stored in that user's profile
' attributes. OnPreInit configures the master so the page shows without navigation or a tracking
' script. OnInit validates the link and enables or disables the buttons, and each click handler
' checks the guid again before changing the user.
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Site.UI
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.UI.Managers

Namespace UI.Pages
Public Class ActivatePage
    Inherits PageBase

    Protected WithEvents ctlForm As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBody
    Protected WithEvents btnActivate As Global.Sysazo.Incentive.Web.Site.UI.Controls.Button
    Protected WithEvents btnDelete As Global.Sysazo.Incentive.Web.Site.UI.Controls.AnchorButton

    Private m_objUser As User
    Private m_strGuid As String

#Region " OnPreInit "

    ''' <summary>
    ''' Raises the <see cref="E:System.Web.UI.Page.PreInit"></see> event.
    ''' </summary>
    ''' <param name="e">An <see cref="T:System.EventArgs"></see> object that contains the event data.</param>
    Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
        ' Set before the base PreInit runs, so the base sees this page as excluded from the access
        ' check.
        ExcludeAccessCheck = True
        MyBase.OnPreInit(e)
        With CType(Master, MasterPageBase)
            .SelectedMenu = "login"
            .BodyCssClass = "settings nonav"
            .HelpID = "activateuser"
        End With
    End Sub

#End Region

#Region " OnInit "

    ''' <summary>
    ''' Raises the <see cref="E:System.Web.UI.Control.Init" /> event.
    ''' </summary>
    ''' <param name="e">An <see cref="T:System.EventArgs" /> object that contains the event data.</param>
    Protected Overrides Sub OnInit(ByVal e As EventArgs)

        MyBase.OnInit(e)

        ' Load user object from querystring
        Dim intUserID As Integer
        ' A missing or non-numeric userid leaves m_objUser Nothing, which later disables both
        ' buttons.
        If Int32.TryParse(Request.QueryString("userid"), intUserID) Then
            m_objUser = UserManager.Get(intUserID)
        End If

        ' Load guid
        m_strGuid = Request.QueryString("guid")

        ' If no guid was presented, cancel page
        If String.IsNullOrEmpty(m_strGuid) Then
            Response.Write("No access")
            ' Response.End stops processing here, so a link without a guid renders only the text
            ' above.
            Response.End()
        End If

        ' An unknown user or a wrong guid still renders the page, but with both buttons disabled.
        If m_objUser Is Nothing OrElse m_objUser.Profile.Attributes("guid") <> m_strGuid Then
            btnActivate.Enabled = False
            btnDelete.Enabled = False
        Else
            btnActivate.OnClientClick = "if (!window.confirm('" & Resources.incentive.ActivateUser & "')) { return false; }"
            btnDelete.OnClientClick = "if (!window.confirm('" & Resources.incentive.DeleteUser & "')) { return false; }"
        End If

    End Sub

#End Region

#Region " Events "

    Private Sub btnActivate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnActivate.Click
        ' The guid is checked again when the click is handled. On a match, the account is enabled
        ' and the stored guid is removed in a single update.
        If m_objUser IsNot Nothing AndAlso m_objUser.Profile.Attributes("guid") = m_strGuid Then
            m_objUser.Enabled = True
            m_objUser.Profile.Attributes.Remove("guid")
            UserManager.Update(m_objUser, False)
            btnActivate.Enabled = False
            btnDelete.Enabled = False
            DisplayMessage(Resources.incentive.UserActivated)
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        If m_objUser IsNot Nothing AndAlso m_objUser.Profile.Attributes("guid") = m_strGuid Then
            Try
                UserManager.Remove(m_objUser.ID)
                DisplayMessage(Resources.incentive.UserDeleted)
            Catch ex As Exception
                LoggingManager.Log("Error removing user.", ex)
                DisplayMessage(Resources.incentive.RemoveUserError)
            End Try
            ' Both buttons are disabled whether the removal succeeded or failed, so neither can be
            ' clicked again on the returned page.
            btnActivate.Enabled = False
            btnDelete.Enabled = False
        End If
    End Sub

#End Region

End Class
End Namespace
