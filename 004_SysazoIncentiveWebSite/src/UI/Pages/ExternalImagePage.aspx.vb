Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Web.Site.UI
Namespace UI.Pages
Partial Public Class ExternalImagePage
    Inherits PageBase

    Protected Overrides Sub OnInit(ByVal e As EventArgs)

        MyBase.OnInit(e)
        ' Points the stylesheet link at incentive.css directly under the current theme URL, which
        ' is used as a plain prefix.
        lnkCss.Href = String.Format("{0}incentive.css", ThemeManager.CurrentThemeUrl)

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)

    End Sub

End Class
End Namespace
