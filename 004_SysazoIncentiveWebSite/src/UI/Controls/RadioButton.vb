' Radio button that always takes the "radio" CSS class and makes its onclick start with
' Global_IsDirty = true;, adding it once before any existing handler, so a click marks the page as
' changed.
Namespace UI.Controls
  Public Class RadioButton
    Inherits System.Web.UI.WebControls.RadioButton

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
      MyBase.OnLoad(e)
      If String.IsNullOrEmpty(Attributes("onclick")) Then
        Attributes.Add("onclick", "Global_IsDirty = true;")
      ElseIf Not Attributes("onclick").StartsWith("Global_IsDirty = true;", System.StringComparison.Ordinal) Then
        Attributes.Add("onclick", "Global_IsDirty = true;" & Attributes("onclick"))
      End If
      CssClass = "radio"
    End Sub

  End Class
End Namespace
