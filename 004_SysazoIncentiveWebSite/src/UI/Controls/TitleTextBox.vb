' Text box that shows its ToolTip as a placeholder. When the text is empty or equals the ToolTip,
' OnLoad clears Text and adds the textboxdefault class, and Render then writes the ToolTip as the
' value. On the client, onfocus clears a value equal to the title, and onblur puts the title back
' when the box is empty, swapping the classes to match.
Namespace UI.Controls
  Public Class TitleTextBox
    Inherits System.Web.UI.WebControls.TextBox

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
      ' Suffixes added by an earlier load are removed first so they do not pile up, e.g. "big
      ' textbox textboxdefault" becomes "big".
      Dim strCssClass As String = CssClass
      If strCssClass.EndsWith(" textbox textboxdefault") Then
        strCssClass = strCssClass.Substring(0, strCssClass.Length - " textbox textboxdefault".Length)
      ElseIf strCssClass.EndsWith(" textbox") Then
        strCssClass = strCssClass.Substring(0, strCssClass.Length - " textbox".Length)
      End If

      MyBase.OnLoad(e)
      If Not String.IsNullOrEmpty(ToolTip) AndAlso (String.IsNullOrEmpty(Text) OrElse Text = ToolTip) Then
        Text = String.Empty
        CssClass = strCssClass & " textbox textboxdefault"
      Else
        CssClass = strCssClass & " textbox"
      End If
      Attributes("onfocus") = "if (this.value == this.title) { this.value = ''; } this.className='" & strCssClass & " textbox';"
      Attributes("onblur") = "if (this.value == '') { this.value = this.title; this.className='" & strCssClass & " textbox textboxdefault'; } else { this.className='" & strCssClass & " textbox'; }"
    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
      If Not String.IsNullOrEmpty(ToolTip) AndAlso String.IsNullOrEmpty(Text) Then
        Text = ToolTip
      End If
      MyBase.Render(writer)
    End Sub

  End Class
End Namespace
