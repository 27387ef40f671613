' Shows a login form, checks the entered user name and password, and on success issues a
' forms-authentication ticket and redirects. OnPreInit sends users already signed in with a
' Windows identity to the site root. OnInit fills the language list and preselects an entry from
' the language cookie or the current culture. Both login buttons call Login. Login refuses a
' blocked user name and address pair, validates the fields and authenticates. Failures go through
' InvalidLogin, which counts attempts per pair in the cache and blocks the pair for ten minutes at
' the tenth failure.
Imports System.Web
Imports System.Web.Caching
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Configuration
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.UI
Imports Sysazo.Incentive.Web.UI.Managers

Namespace UI.Pages
Public Class LoginPage : Inherits PageBase
#Region " Web Form Designer Generated Code "

#Region " Control Declarations "

    Protected WithEvents ctlForm As FormBody
    Protected WithEvents lblUserName As FormBodyItem
    Protected WithEvents txtUserName As Controls.TextBox
    Protected WithEvents lblPassword As FormBodyItem
    Protected WithEvents txtPassword As Controls.TextBox
    Protected WithEvents lblLanguage As FormBodyItem
    Protected WithEvents lstLanguage As Controls.DropDownList
    Protected WithEvents lblRememberMe As FormBodyItem
    Protected WithEvents ctlRememberMe As TFSelector
    Protected WithEvents divLoginFailed As HtmlGenericControl
    Protected WithEvents btnLoginHidden As System.Web.UI.WebControls.Button
    Protected WithEvents btnLogin As Controls.Button
    Protected WithEvents btnForgotPassword As Anchor
    Protected WithEvents btnSignup As Anchor
    Protected WithEvents btnCancel As Anchor

#End Region

#End Region

#Region " Page Events "

    Protected Overloads Overrides Sub OnPreInit(ByVal e As EventArgs)
        MyBase.OnPreInit(e)

        ' Page title and description
        With CType(Master, MasterPageBase)
            .SelectedMenu = "login"
            .BodyCssClass = "settings nonav"
            .HelpID = "login"
        End With

        ' Redirect Windows: if Windows users try to access this page by accident show the homepage instead.
        If User.Identity.IsAuthenticated AndAlso TypeOf System.Web.HttpContext.Current.User.Identity Is System.Security.Principal.WindowsIdentity Then
            ' Passing True ends the response, so the rest of the page lifecycle does not run for
            ' Windows users.
            Response.Redirect("~/", True)
        End If
    End Sub

    Protected Overloads Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)

        ' Ini forgot password URL
        btnForgotPassword.HRef = PathHelper.RootUrl & "pages/forgotpassword.aspx"
        btnSignup.HRef = PathHelper.RootUrl & "pages/signup.aspx"
        btnCancel.HRef = PathHelper.RootUrl

        ' Setting hide sign on
        If SettingsManager.Get("user.showsignup", "0") = "0" Then
            btnSignup.Visible = False
        End If

        ' Load the languages and cookies
        With lstLanguage
            .DataSource = LoadLanguages()
            .DataTextField = "Text"
            .DataValueField = "Value"
            .DataBind()
        End With

        ' A stored language cookie takes precedence over the language from GlobalizationManager.
        If Not Request.Cookies("language") Is Nothing Then
            SelectLanguage(Request.Cookies("language").Value)
        Else
            SelectLanguage(GlobalizationManager.GetLanguageName)
        End If
    End Sub

    ''' <summary>Load all the available languages.</summary>
    Private Function LoadLanguages() As ListItemCollection
        Dim coll As New ListItemCollection

        For Each cfgLanguage As LanguageConfiguration In IncentiveConfiguration.Current.Languages
            coll.Add(New ListItem(cfgLanguage.Name, cfgLanguage.Code))
        Next

        Return coll
    End Function

    ''' <summary>Selects the language.</summary>
    ''' <param name="strLanguageID">The language id.</param>
    Private Sub SelectLanguage(ByVal strLanguageID As String)
        ' Longer values are cut to two characters before comparing, so "en-US" is compared as
        ' "en".
        If Not String.IsNullOrEmpty(strLanguageID) AndAlso strLanguageID.Length > 2 Then
            strLanguageID = strLanguageID.Substring(0, 2)
        End If

        ' Clears any earlier selection, so if no item matches, nothing is selected.
        lstLanguage.SelectedIndex = -1

        For Each item As ListItem In lstLanguage.Items
            If item.Value = strLanguageID Then
                item.Selected = True
                ' Stops at the first match, so only one item is selected even if two items share a
                ' code.
                Exit Sub
            End If
        Next
    End Sub

    Private Sub btnLogin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLogin.Click
        Login()
    End Sub

    Private Sub btnLoginHidden_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoginHidden.Click
        Login()
    End Sub

    Private Sub Login()
        ' If the username is banned don't even try to log the user in.
        If Cache.Get(txtUserName.Text & "::" & Request.ServerVariables("REMOTE_ADDR")) IsNot Nothing Then
            ShowLoginFailedMessage()
            Return
        End If

        ' Validate page
        If Not ValidatePage(False, txtUserName, txtPassword) Then Return

        Try
            ' Authenticates user
            Dim objUser As User = UserManager.Authenticate(txtUserName.Text, txtPassword.Text)

            ' A null user means the credentials were rejected, which counts as a failed attempt.
            If objUser Is Nothing Then
                InvalidLogin(Resources.incentive.LoginFailed)
                Return
            End If

            ' Login is accepted: set cookies and session items.
            ' Create a cookie
            Response.Cookies("language").Value = GlobalizationManager.GetLanguageName(lstLanguage.SelectedValue)
            ' The cookie lasts one year and uses path "/" so every page can read it. It stores the
            ' language name derived from the selected code.
            Response.Cookies("language").Expires = DateAdd("yyyy", 1, Now)
            Response.Cookies("language").Path = "/"

            ' Reset no of logon attempts
            Session("loginfailed") = 0
            ' Drops this pair's failure counter so earlier misses do not count toward a later
            ' block.
            Cache.Remove("loginfailed::" & txtUserName.Text & "::" & Request.ServerVariables("REMOTE_ADDR"))

            ' Redirects to the start page
            FormsAuthentication.RedirectFromLoginPage(objUser.Username, ctlRememberMe.Selected)
        Catch ex As Exception
            ' Exceptions are logged and shown to the user but do not increase the failure count.
            LoggingManager.Log("An error occurred when logging in.", ex)
            DisplayMessage(String.Format("An error occurred when logging in.\n\nError message:\n{0}", ex.Message))
        End Try
    End Sub

    Private Sub InvalidLogin(ByVal strMessage As String)
        Dim intNoOfLogin As Integer
        Dim strBlockKey As String = txtUserName.Text & "::" & Request.ServerVariables("REMOTE_ADDR")
        ' The counter key adds a "loginfailed::" prefix to the block key, so the two cache entries
        ' never share a key.
        Dim strCountKey As String = "loginfailed::" & strBlockKey

        Dim objCount As Object = Cache.Get(strCountKey)
        If objCount IsNot Nothing Then
            intNoOfLogin = CInt(objCount)
        End If

        ' For example, nine cached failures plus this one gives 10, which triggers the block.
        intNoOfLogin += 1

        If intNoOfLogin >= 10 Then
            ShowLoginFailedMessage()

            ' The block uses a fixed expiry ten minutes from now, and removing the counter means
            ' counting restarts at zero once the block lapses.
            Cache.Insert(strBlockKey, "", Nothing, DateTime.Now.AddMinutes(10), System.Web.Caching.Cache.NoSlidingExpiration)
            Cache.Remove(strCountKey)

            Session("loginfailed") = 0
        Else
            ' Each insert resets the fixed expiry, so the count is lost only after ten minutes
            ' with no failure for this pair.
            Cache.Insert(strCountKey, intNoOfLogin, Nothing, DateTime.Now.AddMinutes(10), System.Web.Caching.Cache.NoSlidingExpiration)

            Session("loginfailed") = intNoOfLogin

            DisplayMessage(strMessage)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the form rows and login button with the blocked-address message.
    ''' </summary>
    Private Sub ShowLoginFailedMessage()
        divLoginFailed.Visible = True
        divLoginFailed.InnerHtml = Resources.incentive.YourIPAddressIsBlocked
        lblUserName.Visible = False
        lblPassword.Visible = False
        lblLanguage.Visible = False
        lblRememberMe.Visible = False
        btnLogin.Visible = False
    End Sub

#End Region

End Class
End Namespace
