' Shows an administrative system-information page with assembly and database versions, license
' details and content counts, and lets administrators rebuild search text, clear search words or
' update the license key. OnPreInit sets up the master page and checks the policy before OnInit
' runs. OnInit wires the client-side confirm scripts and admin-only visibility on every request,
' but fills the read-only fields only on first load, so postbacks keep whatever the controls carry
' in their state. The click handlers run after that on postback and report their outcome through
' DisplayMessage.
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.Resources
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.UI.Managers


Namespace UI.Pages
Partial Public Class GeneralInformationPage
    Inherits PageBase

#Region "Variables"

    Private m_strFileID As String
    Private m_strUserID As String

#End Region

#Region "Page_"

    Protected Overrides Sub OnPreInit(ByVal e As EventArgs)
        MyBase.OnPreInit(e)

        ' The cast requires the page's master to derive from MasterPageBase, otherwise it throws
        ' InvalidCastException.
        With CType(Master, MasterPageBase)
            .SelectedMenu = "settings"
            .BodyCssClass = "settings systeminformation"
            .HelpID = "generalinformation"
        End With

        ' The policy is checked in PreInit, before OnInit builds any content and before any click
        ' handler can run.
        CheckPolicy("systeminformation")
    End Sub

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)

        ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.SystemInformation, Nothing)

        ' If the confirm dialog returns false, the postback is cancelled. If the user confirms,
        ' divProgress is shown while the server rebuilds, and btnRebuild_Click hides it again. The
        ' doubled braces are String.Format escapes for literal JavaScript braces.
        btnRebuild.OnClientClick = String.Format("if(!window.confirm('{0}')) {{ return false; }} else {{ document.getElementById('divProgress').style.display = ''; return true; }};", Resources.incentive.RebuildSearchTextQuestion)
        btnClear.OnClientClick = String.Format("return window.confirm('{0}');", Resources.incentive.ClearSearchWordQuestion)
        ' Navigation to settings happens entirely in the browser, and returning false stops the
        ' button from posting back.
        btnCancel.OnClientClick = String.Format("window.location.href = '{0}settings';return false;", PathHelper.RootUrl)

        ' Visibility is reapplied on every request, not only on first load, so postbacks cannot
        ' bring the admin controls back for other users.
        btnRebuild.Visible = UserManager.CurrentUser.IsAdmin
        btnClear.Visible = UserManager.CurrentUser.IsAdmin
        lblLicenseKey.Visible = UserManager.CurrentUser.IsAdmin

        If Not Page.IsPostBack Then

            Dim dbVersion As String = SettingsManager.GetDatabaseVersion
            Dim coreVersion As String = String.Format("{0}.{1}.{2}", System.Reflection.Assembly.Load("Sysazo.Incentive").GetName.Version.Major, System.Reflection.Assembly.Load("Sysazo.Incentive").GetName.Version.Minor, System.Reflection.Assembly.Load("Sysazo.Incentive").GetName.Version.Build)

            txtWebSiteVersion.Text = String.Format("Sysazo.Incentive.Web.Site: {0}.{1}.{2}", System.Reflection.Assembly.GetExecutingAssembly().GetName.Version.Major, System.Reflection.Assembly.GetExecutingAssembly().GetName.Version.Minor, System.Reflection.Assembly.GetExecutingAssembly().GetName.Version.Build)
            txtWebVersion.Text = String.Format("Sysazo.Incentive.Web: {0}.{1}.{2}", System.Reflection.Assembly.Load("Sysazo.Incentive.Web").GetName.Version.Major, System.Reflection.Assembly.Load("Sysazo.Incentive.Web").GetName.Version.Minor, System.Reflection.Assembly.Load("Sysazo.Incentive.Web").GetName.Version.Build)
            txtCoreVersion.Text = String.Format("Sysazo.Incentive: {0}", coreVersion)
            txtDBVersion.Text = String.Format("Database version: {0}", dbVersion)

            ' This is a plain string comparison, so the database version must use the same
            ' three-part form. For example, "3.2.1" against "3.2" counts as a mismatch and turns
            ' the label red.
            If dbVersion <> coreVersion Then
                txtDBVersion.ForeColor = Drawing.Color.Red
                txtDBVersion.ToolTip = String.Format("Database version differ from the Sysazo.Incentive version. Please run the upgrade script for version {0}. You will find this script on support.sysazo.com.", coreVersion)
            End If

            ' The checkbox toggles the license textbox's disabled state in the browser, addressed
            ' through its generated ClientID.
            chkEditLicense.Attributes.Add("onclick", "document.getElementById('" & txtLicenseKey.ClientID & "').disabled = !this.checked;")
            txtLicenseKey.Text = LicenseManager.Info.Key
            txtRegisteredTo.Text = String.Format(Resources.incentive.RegisteredTo, LicenseManager.Info.Name)
            ' For a Date, Nothing is the default value, so the expiry suffix is appended only when
            ' the license carries a real expiry date.
            If LicenseManager.Info.Expires <> Nothing Then
                txtRegisteredTo.Text &= " (" & String.Format(Resources.incentive.Expires, LicenseManager.Info.Expires.ToShortDateString) & ")"
            End If
            txtNumberOfUsers.Text = String.Format(Resources.incentive.NumberOfUsers, LicenseManager.Info.Users)
            ' Single quotes are escaped so the resource text cannot end the JavaScript string
            ' literal early.
            anchorUpdateLicense.Attributes.Add("onclick", "return window.confirm('" + Resources.incentive.UpdateLicenseQuestion.Replace("'", "\'") + "');")

            ' Each count is a separate ContentManager call made only on first load, so the figures
            ' are not refreshed on postback.
            txtNumberOfArticles.Text = String.Format("Articles: {0}", ContentManager.GetCount(Nothing, Nothing, Model.ContentType.Article))
            txtNumberOfBlogs.Text = String.Format("Blogs: {0}", ContentManager.GetCount(Nothing, Nothing, Model.ContentType.Blog))
            txtNumberOfPostings.Text = String.Format("Postings: {0}", ContentManager.GetCount(Nothing, Nothing, Model.ContentType.Post))
            txtNumberOfFiles.Text = String.Format("Files: {0}", ContentManager.GetCount(Nothing, Nothing, Model.ContentType.File))
            txtNumberOfComments.Text = String.Format("Comments: {0}", ContentManager.GetCount(Nothing, Nothing, Model.ContentType.Comment))
            txtNumberOfUserCount.Text = String.Format("Users: {0}", ContentManager.GetCount(Nothing, Nothing, Model.ContentType.Profile))
        End If

    End Sub

#End Region

#Region "Page Load"
    Private Sub anchorUpdateLicense_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles anchorUpdateLicense.Click

        Dim result As String = ""
        ' Success is judged only by result being empty after the call. Non-empty text is shown
        ' inside the UpdateLicenseException message.
        LicenseManager.Update(txtLicenseKey.Text, result)

        If Not String.IsNullOrEmpty(result) Then
            Me.DisplayMessage(String.Format(Resources.incentive.UpdateLicenseException, result))
        Else
            Me.DisplayMessage(Resources.incentive.LicenseUpdated)

            ' Only the user count is refreshed here, as a bare number rather than the
            ' NumberOfUsers-formatted text from OnInit. The other license fields keep their posted
            ' values.
            chkEditLicense.Checked = False
            txtNumberOfUsers.Text = LicenseManager.Info.Users.ToString()
        End If

    End Sub
#End Region

#Region "btn_"
    Private Sub btnRebuild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRebuild.Click
        Try
            ContentManager.RebuildSearchText()
            DisplayMessage(Resources.incentive.RebuildSearchTextDone)
        Catch ex As Exception
            ' Single quotes in the exception text are escaped before display, and the full
            ' exception goes to the log.
            DisplayMessage("An exception occurred while rebuilding the search text. Exception: \n\n: " & ex.Message.Replace("'", "\'"))
            LoggingManager.Log("An exception occurred while rebuilding the search text.", ex)
        End Try

        ' This sits outside the Try, so the progress box opened by the client confirm is hidden on
        ' success and on failure. The guard avoids registering the same key twice.
        If Not Page.ClientScript.IsStartupScriptRegistered("hideprogressbar") Then
            Page.ClientScript.RegisterStartupScript(Me.GetType(), "hideprogressbar", "document.getElementById('divProgress').style.display = 'none';", True)
        End If
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' The only confirmation is the client-side dialog wired in OnInit, and there is no
        ' exception handling here.
        ContentManager.ClearSearchWords()
        DisplayMessage(Resources.incentive.ClearSearchWordsDone)

    End Sub

#End Region

End Class
End Namespace
