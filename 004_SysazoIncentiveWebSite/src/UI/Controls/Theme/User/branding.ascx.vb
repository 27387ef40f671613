Namespace UI.Controls.Theme.User
    Partial Public Class Branding
        Inherits UserControlBase

    End Class
End Namespace
