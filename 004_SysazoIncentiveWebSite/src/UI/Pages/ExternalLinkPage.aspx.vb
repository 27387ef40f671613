Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Web.Site.UI
Namespace UI.Pages
Partial Public Class ExternalLinkPage
    Inherits PageBase

    Protected Overrides Sub OnInit(ByVal e As EventArgs)

        MyBase.OnInit(e)
        lnkCss.Href = String.Format("{0}incentive.css", ThemeManager.CurrentThemeUrl)

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)

        ' The list is filled only on the first request. On postbacks the items are restored from
        ' view state, so adding them again would duplicate them.
        If Not Page.IsPostBack Then
            With lstType.Items
                .Add(New ListItem(String.Format("- {0} -", Resources.incentive.CustomLink), ""))
                .Add(New ListItem("http://", "http://"))
                .Add(New ListItem("ftp://", "ftp://"))
                .Add(New ListItem("mailto:", "mailto:"))
                .Add(New ListItem("file://", "file://"))
                .Add(New ListItem("https://", "https://"))
                .Add(New ListItem("javascript:", "javascript:"))
                .Add(New ListItem("news://", "news://"))
            End With

            ' Choosing a type copies its prefix into the element with id txtExternalLink in the
            ' browser. The CustomLink entry has an empty value, so it clears that field.
            lstType.Attributes("onchange") = "document.getElementById('txtExternalLink').value = this.value;"
            lstType.SelectedIndex = 1
        End If

    End Sub

End Class
End Namespace
