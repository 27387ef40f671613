Imports Sysazo.Incentive.Logic

Namespace UI.Controls.Theme.User
    Public Partial Class Footer
        Inherits UserControlBase

    End Class
End Namespace
