Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.UI.Managers
Imports System.Web
Imports System.Web.UI

Partial Public Class _default
    Inherits System.Web.UI.Page
    Protected _LanguageID As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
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
    End Sub

End Class
