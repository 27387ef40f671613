Namespace ConsumerSecure
Partial Public Class RadSpell
    Inherits UI.Controls.UserControlBase
End Class
End Namespace
