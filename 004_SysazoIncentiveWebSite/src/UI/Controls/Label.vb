' Label that sets its CSS class to "color3 label" on a first, non-postback load only.
Namespace UI.Controls
  Public Class Label
    Inherits System.Web.UI.WebControls.Label

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
      MyBase.OnLoad(e)
      If Not Page.IsPostBack Then CssClass = "color3 label"
    End Sub

  End Class
End Namespace
