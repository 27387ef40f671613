' Image button subclass that adds nothing to the base ImageButton.
Namespace UI.Controls
  Public Class ImageButton
    Inherits System.Web.UI.WebControls.ImageButton

  End Class
End Namespace
