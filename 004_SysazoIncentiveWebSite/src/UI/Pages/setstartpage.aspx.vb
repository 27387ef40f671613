' Stores the page given in the url query string as the current user's start page, root-relative
' and lowercased, then redirects there; nothing happens without a url or a signed-in user.
Imports System
Imports System.Web
Imports Sysazo.Incentive.Logic

Namespace UI.Pages
    Public Class SetStartPage
        Inherits PageBase
        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)

            If Not (String.IsNullOrEmpty(Request.QueryString("url"))) AndAlso UserManager.CurrentUser IsNot Nothing Then
                Dim redirect As String

                If Web.Helper.PathHelper.RootUrl = "/" Then
                    redirect = Request.QueryString("url").ToLower()
                Else
                    ' With RootUrl "/app/", "/App/Pages/X.aspx" becomes "pages/x.aspx", and the
                    ' redirect goes to "/app/pages/x.aspx".
                    redirect = Request.QueryString("url").ToLower().Replace(Web.Helper.PathHelper.RootUrl.ToLower(), "")
                End If

                redirect = redirect.TrimStart("/"c, "\"c)

                UserManager.CurrentUser.Profile.Attributes("startpage") = redirect
                Logic.UserManager.Update(UserManager.CurrentUser, False)

                Response.Redirect(String.Format("{0}{1}", Web.Helper.PathHelper.RootUrl, redirect))
            End If
        End Sub
    End Class
End Namespace
