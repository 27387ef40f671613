' Sets up the search page: it styles the master page, picks which search targets and widgets to
' show from settings, attaches autocomplete to the query box and, on click, redirects to the
' search URL for the chosen target.
Imports System.Web.UI
Imports Sysazo.Incentive.Configuration
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.UI.Managers


Namespace UI.Pages

  Partial Class Search
    Inherits PageBase


    Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
      MyBase.OnPreInit(e)

      With CType(Master, MasterPageBase)
        .BodyCssClass = "search"
        ' The master's own search box is hidden because this page supplies one.
        .ShowSearch = False
        .HelpID = "search"
      End With

    End Sub

    Protected Overrides Sub OnInit(ByVal e As EventArgs)

      MyBase.OnInit(e)

      btnSearch.ImageUrl = ThemeManager.GetUrl("img/go.gif")

      If SettingsManager.Get("searchcloud", "1").Equals("1") Then
        ctlSearchCloud.LoadSearchTerms(Space.All, Nothing, 30, 50)
      End If

      ' Index 2 is removed before index 1 so the first removal does not shift the item the second
      ' one targets.
      If SettingsManager.Get("showblog", "1") <> "1" Then
        rblSearch.Items.RemoveAt(2)
      End If

      If SettingsManager.Get("showwiki", "1") <> "1" Then
        rblSearch.Items.RemoveAt(1)
      End If

      If SettingsManager.Get("showwidgetsonsearch", "1") <> "1" Then
        Me.ctlFrame.Visible = False
      End If

      ' Runs after the other removals, so it drops whichever item is last by then.
      If String.IsNullOrEmpty(SettingsManager.Get("general.indexservercatalog")) Then
        rblSearch.Items.RemoveAt(rblSearch.Items.Count - 1)
      End If

      ' Autocomplete scripts are registered on the first load only.
      If Not Page.IsPostBack Then
        Page.ClientScript.RegisterClientScriptInclude("ac1", String.Format("{0}controls/scripts/jquery.autocomplete.js", PathHelper.RootUrl()))
        ScriptManager.RegisterStartupScript(Page, Page.GetType(), "ac2", String.Format("$(""#{0}"").autocomplete('{1}', {{ scroll: false, selectFirst: false }});", txtQuery.ClientID, String.Format("{0}services/servicehelper.asmx/AutoComplete", PathHelper.RootUrl())), True)
      End If

      ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.Search, Nothing)
    End Sub

    Protected Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
      ' Text equal to the watermark means nothing was typed, so no redirect happens.
      If txtQuery.Text = wm.WatermarkText Then Return
      ' The selected value is appended right after "search" to form the target page name.
      Response.Redirect(String.Format("{0}search{1}?q={2}", Incentive.Configuration.IncentiveConfiguration.Current.RootUrl, rblSearch.SelectedValue, PageHelper.UrlEncodeString(txtQuery.Text.Trim())))
    End Sub

  End Class
End Namespace
