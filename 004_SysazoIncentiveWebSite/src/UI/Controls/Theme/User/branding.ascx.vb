Namespace UI.Controls.Theme.User
    Partial Class Branding
        Inherits UserControlBase

    End Class
End Namespace
