Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.UI.Managers
Imports System.Web
Imports System.Web.UI

Partial Public Class _default
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Protected so the page's markup can read the resolved language code.
    ''' </summary>
    Protected _LanguageID As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Resolves a two-letter, lowercase language code: the "language" cookie first, then
        ' GlobalizationManager, then "en". For example, "EN-US" becomes "en-us" and then "en".
        If Request.Cookies("language") IsNot Nothing Then
            _LanguageID = Request.Cookies("language").Value
        Else
            _LanguageID = GlobalizationManager.GetLanguageName
        End If

        If String.IsNullOrEmpty(_LanguageID) Then
            _LanguageID = "en"
        End If

        _LanguageID = _LanguageID.ToLower()

        If _LanguageID.Length > 2 Then
            _LanguageID = _LanguageID.Substring(0, 2)
        End If

        ' A signed-in user's start page (stored by setstartpage.aspx) takes the place of the search page.
        If Request.IsAuthenticated AndAlso UserManager.CurrentUser.Profile IsNot Nothing AndAlso Not String.IsNullOrEmpty(UserManager.CurrentUser.Profile.Attributes("startpage")) Then
            Response.Redirect("~/" & UserManager.CurrentUser.Profile.Attributes("startpage"))
        End If
    End Sub

End Class
