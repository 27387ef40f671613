Imports Sysazo.Incentive.Web.Site.UI.MasterPages
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.UI.Managers
Imports System.Web

Namespace UI.Pages

    Public Partial Class Widgets
        Inherits PageBase

        Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)

            MyBase.OnPreInit(e)

            ' The master is cast to the concrete site type, so this page only works with that
            ' master page, and any other master makes the cast throw.
            With CType(Master, MasterPages.site)
                .SelectedMenu = "widgets"
                .BodyCssClass = "widgets"
                .HelpID = "widgets"
            End With

        End Sub

        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)

            MyBase.OnInit(e)

            ' Only the title is supplied to the meta helper, and Nothing is passed for the other
            ' two values.
            ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.Widgets, Nothing)

        End Sub

    End Class

End Namespace
