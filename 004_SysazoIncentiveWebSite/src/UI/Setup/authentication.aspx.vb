Imports Sysazo.Incentive.Logic
Imports System.Configuration
Imports System.Web.Configuration

Namespace UI.Setup
Public Partial Class _authentication
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Set by Page_Load from the site's web.config; next_Click reads a fresh copy of its own.
    ''' </summary>
    Private objAuthentication As AuthenticationSection

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        ' Tells the setup master page that this is the "authentication" step.
        Dim objMaster As setup = DirectCast(Me.Master, setup)
        objMaster.StepName() = "authentication"
        MyBase.OnInit(e)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Opens the application root web.config, so the mode currently configured decides which
        ' radio button starts out checked.
        Dim objConfiguration As System.Configuration.Configuration = WebConfigurationManager.OpenWebConfiguration("~")
        objAuthentication = DirectCast(objConfiguration.GetSection("system.web/authentication"), AuthenticationSection)

        If Not Page.IsPostBack Then
            If objAuthentication.Mode = System.Web.Configuration.AuthenticationMode.Windows Then
                radForms.Checked = False
                radWindows.Checked = True

                txtAdUsername.Text = SettingsManager.Get("adusername")
            Else
                radForms.Checked = True
                radWindows.Checked = False

                ' In Forms mode, prefills the username with the first admin found among the users
                ' sorted by name, descending.
                Dim objUser As Model.User = UserManager.GetUsers(0, 0, 0, Model.SortUserColumn.Name, Model.SortDirection.Descending).FirstOrDefault(Function(x) x.IsAdmin = True)

                If objUser IsNot Nothing Then
                    txtUsername.Text = objUser.Username
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each validation failure shows its message and exits before anything is saved. On success,
    ''' the chosen mode is written, the default settings are stored, and the user is sent to the
    ''' summary step.
    ''' </summary>
    Private Sub next_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim objConfiguration As System.Configuration.Configuration = WebConfigurationManager.OpenWebConfiguration("~")
        Dim objAuthentication As AuthenticationSection = DirectCast(objConfiguration.GetSection("system.web/authentication"), AuthenticationSection)
        Dim objAuthorization As AuthorizationSection = DirectCast(objConfiguration.GetSection("system.web/authorization"), AuthorizationSection)

        If radWindows.Checked = True Then
            If String.IsNullOrEmpty(txtAdUsername.Text) Then
                msgAdUsername.Attributes("class") = "error"
                msgAdUsername.InnerText = Resources.incentive.NoADUsername
                Exit Sub
            Else
                ' The AD credentials are checked by asking for the default naming context; an
                ' empty result means they could not be used.
                Dim strADSPath As String = UserManager.GetDefaultNamingContext(txtAdUsername.Text, txtAdPassword.Text)

                If String.IsNullOrEmpty(strADSPath) Then
                    msgAdPassword.Attributes("class") = "error"
                    msgAdPassword.InnerText = Resources.incentive.WrongUserCredentials
                    Exit Sub
                End If

                ' Stores the directory path and credentials for later use, together with a sync
                ' interval of "72".
                SettingsManager.Insert("adspath", strADSPath)
                SettingsManager.Insert("adusername", txtAdUsername.Text)
                SettingsManager.Insert("adpassword", txtAdPassword.Text)
                SettingsManager.Insert("syncinterval", "72")
            End If

            ' web.config is rewritten only when the mode actually changes. Clearing the
            ' authorization rules removes the deny-anonymous rule that Forms mode adds.
            If objAuthentication.Mode <> System.Web.Configuration.AuthenticationMode.Windows Then
                objAuthentication.Mode = System.Web.Configuration.AuthenticationMode.Windows

                objAuthorization.Rules.Clear()
                objConfiguration.Save()
            End If
        Else
            If String.IsNullOrEmpty(txtUsername.Text) Then
                msgUsername.Attributes("class") = "error"
                msgUsername.InnerText = Resources.incentive.NoFormsUsername
                Exit Sub
            End If

            If String.IsNullOrEmpty(txtPassword.Text) Then
                msgPassword.Attributes("class") = "error"
                msgPassword.InnerText = Resources.incentive.NoFormsPassword
                Exit Sub
            End If

            If txtPassword.Text <> txtPassword2.Text Then
                ' A password mismatch only reveals the prepared message msgPassword2; no text is
                ' set.
                msgPassword2.Visible = True
                Exit Sub
            End If

            ' Reusing an existing user with this username means rerunning setup resets that user's
            ' password instead of adding a duplicate. A new user is created as an enabled admin.
            Dim objUser As Model.User = UserManager.GetByUsername(txtUsername.Text)

            If objUser Is Nothing Then
                objUser = New Model.User()
                objUser.Username = txtUsername.Text
                objUser.Name = txtUsername.Text
                objUser.IsAdmin = True
                objUser.Enabled = True

                UserManager.Insert(objUser)
            End If

            UserManager.SetPassword(objUser.ID, txtPassword.Text)
            UserManager.UpdateLastLogin(objUser.ID)

            SettingsManager.Insert("user.showsignup", "1")

            If objAuthentication.Mode <> System.Web.Configuration.AuthenticationMode.Forms Then
                objAuthentication.Mode = System.Web.Configuration.AuthenticationMode.Forms

                objAuthorization.Rules.Clear()

                ' Denying "?" refuses anonymous users, so everyone must sign in through Forms
                ' authentication.
                Dim objRule As New AuthorizationRule(AuthorizationRuleAction.Deny)
                objRule.Users.Add("?")

                objAuthorization.Rules.Add(objRule)
                objConfiguration.Save()
            End If
        End If

        ' These defaults are written on both the Windows and Forms paths each time the step
        ' completes.
        SettingsManager.Insert("user.enablenewusers", "1")
        SettingsManager.Insert("user.sendnotification", "0")
        SettingsManager.Insert("smtpenable", "1")
        SettingsManager.Insert("general.allowcomments", "1")
        SettingsManager.Insert("general.captcha", "0")
        SettingsManager.Insert("general.errorreporting", "1")
        SettingsManager.Insert("general.forcechangedescription", "0")
        SettingsManager.Insert("general.forcetags", "0")
        SettingsManager.Insert("general.showdescription", "0")
        SettingsManager.Insert("general.tagconvert", "#,*@&""¤$><")
        SettingsManager.Insert("notify.enabled", "1")
        SettingsManager.Insert("notify.mailformat", "1")
        SettingsManager.Insert("notify.sendtoself", "0")
        SettingsManager.Insert("notify.sender", "donotreply@mail.com")
        SettingsManager.Insert("searchcloud", "1")
        SettingsManager.Insert("showblog", "1")
        SettingsManager.Insert("showmore", "1")
        SettingsManager.Insert("showsearch", "1")
        SettingsManager.Insert("showsettings", "1")
        SettingsManager.Insert("showtopmenu", "1")
        SettingsManager.Insert("showwidgets", "0")
        SettingsManager.Insert("showuserprofile", "1")
        SettingsManager.Insert("showwiki", "1")
        SettingsManager.Insert("user.mailformat", "1")
        SettingsManager.Insert("user.automatic", "1")

        Response.Redirect("~/setup/summary.aspx")
    End Sub
End Class
End Namespace
