' List box subclass that adds nothing to the base ListBox.
Namespace UI.Controls
  Public Class ListBox
    Inherits System.Web.UI.WebControls.ListBox

  End Class
End Namespace
