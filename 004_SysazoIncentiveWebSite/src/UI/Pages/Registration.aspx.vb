' Shows the license registration form, picking its title and help text from the query string and
' the current license state, and lets an administrator save a new key. OnInit also exposes the
' licensed user count and a two-letter lowercase language code, taken from a cookie or the
' globalization default, as protected fields. A successful save redirects to the site root;
' otherwise the error text from LicenseManager.Update is displayed.
Imports Sysazo.Incentive.Configuration
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.Site.UI.Managers
Imports Sysazo.Incentive.Web.UI.Managers

Namespace UI.Pages
Partial Public Class RegistrationPage
    Inherits PageBase

#Region " Page constants "
    ''' <summary>
    ''' Two-letter lowercase language code, set at the end of OnInit.
    ''' </summary>
    Protected _LanguageID As String
    Protected _NumberOfUsers As String

#End Region

#Region " Page lifecycle "
    Protected Overrides Sub OnPreInit(ByVal e As EventArgs)
        MyBase.OnPreInit(e)

        With DirectCast(Master, MasterPageBase)
            .SelectedMenu = "login"
            .BodyCssClass = "settings nonav"
            .HelpID = "licenseregistration"
        End With

    End Sub

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)

        _NumberOfUsers = LicenseManager.Info.Users.ToString

        ' uc=1 takes priority over the license state; otherwise an empty key asks for one, and a
        ' key with a past expiry shows the expired text.
        If Request.QueryString("uc") = "1" Then
            ctlForm.Title = Resources.incentive.UserCountExceededLicense
            ctlForm.Description = Resources.incentive.UserCountExceededLicenseHelpText
            divUserExceeded.Visible = True
        Else
            If String.IsNullOrEmpty(LicenseManager.Info.Key) = True Then
                ctlForm.Title = Resources.incentive.EnterLicenseKey
                ctlForm.Description = Resources.incentive.EnterLicenseKeyHelpText
            Else
                ' An expiry equal to Date.MinValue is treated as not expired, even though it is
                ' earlier than Now.
                If LicenseManager.Info.Expires < Now _
                   AndAlso LicenseManager.Info.Expires.Equals(Date.MinValue) = False Then
                    ctlForm.Title = Resources.incentive.LicenseKeyExpired
                    ctlForm.Description = Resources.incentive.LicenseKeyExpiredHelpText
                Else
                    ctlForm.Title = Resources.incentive.EnterLicenseKey
                    ctlForm.Description = Resources.incentive.EnterLicenseKeyHelpText
                End If
            End If
        End If

        ' Only an administrator gets the key field. It is prefilled with the stored key on first
        ' load only, so a postback keeps what was typed.
        If Not UserManager.CurrentUser Is Nothing _
           AndAlso UserManager.CurrentUser.IsAdmin Then
            lblLicenseKey.Text = Resources.incentive.LicenseKey
            lblLicenseKey.Description = Resources.incentive.LicenseKeyHelpText
            If Not Page.IsPostBack Then
                txtLicenseKey.Text = LicenseManager.Info.Key
            End If
        Else
            ' Non-admins see the form text but no key input or buttons.
            lblButtons.Visible = False
            lblLicenseKey.Visible = False
            If User.Identity.IsAuthenticated = True Then
            End If
        End If

        ' Set language to default
        If Not Request.Cookies("language") Is Nothing Then
            _LanguageID = Request.Cookies("language").Value
        Else
            _LanguageID = GlobalizationManager.GetLanguageName()
        End If


        ' Fallback when the cookie value is empty or no default name is returned.
        If String.IsNullOrEmpty(_LanguageID) Then
            _LanguageID = "en"
        End If


        _LanguageID = _LanguageID.ToLower
        ' E.g. "en-US" becomes "en-us" after ToLower and then "en".
        If _LanguageID.Length > 2 Then
            _LanguageID = _LanguageID.Substring(0, 2)
        End If
    End Sub

#End Region

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim err As String = ""

        ' err starts empty and is checked afterwards; any text left in it is shown instead of
        ' redirecting.
        LicenseManager.Update(txtLicenseKey.Text, err)

        If String.IsNullOrEmpty(err) = False Then
            DisplayMessage(err)
        Else
            ' Passing True ends the response right after the redirect.
            Response.Redirect(IncentiveConfiguration.Current.RootUrl, True)
        End If
    End Sub

End Class
End Namespace
