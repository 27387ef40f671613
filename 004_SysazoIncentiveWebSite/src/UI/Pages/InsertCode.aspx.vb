Imports Sysazo.Incentive.Web.UI.Managers

Namespace UI.Pages
Partial Class InsertCode
    Inherits PageBase

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)

        MyBase.OnInit(e)

        ' Points the stylesheet link at the current theme's editor menu CSS during init.
        lnkCss.Href = ThemeManager.GetUrl("editormenu.css")

    End Sub

End Class
End Namespace
