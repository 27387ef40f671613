' Lets a signed-in user pick which of their widget tabs should receive a widget, and stores that
' choice on their profile. OnInit fills the checkbox list through AddTabsToCheckboxList, once for
' the "search" page and once for the "widgets" page, and only when the matching setting allows it.
' Each checkbox value already holds the page name and tab ID. On save, btnSave_Click appends the
' posted widget ID and type to each checked value. It then adds the result to the profile's
' "addfeed" attribute, saves the profile and clears the user's cache.
Imports System.Collections.Generic
Imports System.Text
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports Sysazo.Incentive
Imports Sysazo.Incentive.Model
Imports Content = Sysazo.Incentive.Model.Content
Imports Sysazo.Incentive.Collections
Imports Sysazo.Incentive.Web.UI
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Web.Site.UI.Managers

Namespace UI.Controls
    Partial Public Class AddWidget
        Inherits UserControlBase

        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)
            ' A user ID of -1 gets no tabs, so the checkbox list stays empty.
            If UserManager.CurrentUser.ID <> -1 Then
                ' A missing setting defaults to "1", so both tab groups show unless they are
                ' switched off.
                If SettingsManager.Get("showwidgetsonsearch", "1") = "1" Then
                    AddTabsToCheckboxList("search")
                End If
                If SettingsManager.Get("showwidgets", "1") = "1" Then
                    AddTabsToCheckboxList("widgets")
                End If
            End If
        End Sub

        Private Sub AddTabsToCheckboxList(ByVal strPageName As String)
            ' Get available widget tabs
            Dim objWidgetManager As New WidgetUIManager(strPageName)

            ' Any page name other than "widgets" gets the Search title.
            Dim strPageTitle As String = CType(IIf(strPageName = "widgets", Resources.incentive.Widgets, Resources.incentive.Search), String)

            Dim lstTabs As IList(Of WidgetTab) = WidgetManager.GetTabsByUser(strPageName, UserManager.CurrentUser.ID)

            ' If no tabs, create the first one to get the ball rolling
            If lstTabs.Count = 0 Then
                ' A new user gets a start tab here, so the list has at least one tab before
                ' filtering.
                lstTabs.Add(objWidgetManager.CreateTab(Resources.incentive.StartTab, 1, 3, strPageName, UserManager.CurrentUser.ID, Nothing))
            End If

            For Each objTab As WidgetTab In lstTabs

                ' Skip forced tabs if the user does not have the policy
                If objTab.Forced AndAlso Not CType(Page, PageBase).PolicyManager.HasPolicy("widgetforcedtabs") Then
                    ' Forced tabs are shown only if the page's PolicyManager grants
                    ' "widgetforcedtabs". This cast needs the hosting page to be a PageBase.
                    Continue For
                End If

                ' The value ":widgets,7," means page "widgets", tab 7. The trailing comma leaves
                ' room for the widget ID that is appended on save.
                Me.chkTabs.Items.Add(New ListItem(String.Format("{0}: {1}", strPageTitle, objTab.TabName), String.Format(":{0},{1},", strPageName, objTab.ID)))
            Next

        End Sub

        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
            ' Save selection 
            Dim sb As New StringBuilder
            Dim strType As String = Request.Form("hdnWidgetType")

            For Each objItem As ListItem In Me.chkTabs.Items
                If objItem.Selected Then
                    ' Value ":widgets,7," with widget "12" and type "rss" gives
                    ' ":widgets,7,12,rss". Entries are joined with no separator, so each one's
                    ' leading colon marks where it starts.
                    sb.AppendFormat("{0}{1},{2}", objItem.Value, Request.Form("hdnWidgetID"), strType)
                End If
            Next

            Dim objAttributes As AttributeDictionary = CType(UserManager.CurrentUser.Profile, Content).Attributes
            ' This appends to any text already there, so repeated saves build up entries.
            objAttributes("addfeed") &= sb.ToString
            ' The profile is saved before the user's cache is cleared, so the next load reads the
            ' updated attributes.
            ContentManager.SetAttributes(CType(UserManager.CurrentUser.Profile, Content))

            ' Must clear user cache
            UserManager.ClearCache(UserManager.CurrentUser.Username)

        End Sub


    End Class
End Namespace
