' Ends the forms-authentication session on load and redirects the browser to the site root.
Imports System.Web.Security

Namespace UI.Pages
Public Class Logout : Inherits System.Web.UI.Page

    Protected Overloads Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        FormsAuthentication.SignOut()
        Response.Redirect("~/")
    End Sub

End Class
End Namespace
