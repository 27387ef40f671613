' Edits the default wiki access list from the settings area. On the first request the permission
' editor is filled from the policy manager's default wiki access. Saving turns each entry into
' "user,group,mask" text, joins the entries with semicolons, and stores the result under
' "wiki.defaultaccess". It then redirects to the settings page, which is also where the cancel
' link points.
Imports System.Web.UI
Imports System.Text
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.Helper

Namespace UI.Pages

    Public Class WikiSetting
        Inherits PageBase

        Protected WithEvents ctlForm As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBody
        Protected WithEvents lblPermissions As Global.Sysazo.Incentive.Web.Site.UI.Controls.FormBodyItem
        Protected WithEvents ctlUpd1 As Global.System.Web.UI.UpdatePanel
        Protected WithEvents ctlPermissionEditor As Global.Sysazo.Incentive.Web.Site.UI.Controls.PermissionEditor
        Protected WithEvents btnSave As Global.Sysazo.Incentive.Web.Site.UI.Controls.Button
        Protected WithEvents btnCancel As Global.Sysazo.Incentive.Web.Site.UI.Controls.Anchor

        ''' <summary>
        ''' The master page's menu, CSS and help settings are applied before the page access check
        ''' runs.
        ''' </summary>
        Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
            MyBase.OnPreInit(e)
            Dim m As MasterPageBase = CType(Master, MasterPageBase)
            m.SelectedMenu = "settings"
            m.BodyCssClass = "settings wikisetting"
            m.HelpID = "wikisetting"
            m = Nothing

            Me.CheckPageAccess(True)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Dim m As New Global.Sysazo.Incentive.Web.Site.UI.Managers.PolicyManager()
            MyBase.OnLoad(e)

            ContentHelper.SetMetaInformation(Me, Nothing, Global.Sysazo.Incentive.Web.Site.Resources.incentive.EditWikiSettings, Nothing)

            btnCancel.HRef = String.Format("{0}pages/settings.aspx", PathHelper.RootUrl())

            ' The access list is filled only on the first request, so a postback does not
            ' overwrite the user's edits in the editor.
            If Not Me.Page.IsPostBack Then
                ctlPermissionEditor.SetAccessList(m.GetDefaultWikiAccess())
            End If
        End Sub

        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
            Dim sb As New StringBuilder()

            For Each ace As AccessControlEntry In ctlPermissionEditor.GetAccessList()
                ' For example, user 5, group 0 and mask 3 append "5,0,3;".
                sb.AppendFormat("{0},{1},{2};", ace.UserID, ace.UserGroupID, ace.AccessMask.GetHashCode)
            Next

            Dim s As String = sb.ToString()

            ' Drops the trailing semicolon, so "5,0,3;7,2,1;" becomes "5,0,3;7,2,1". An empty list
            ' stores an empty string.
            If Not String.IsNullOrEmpty(s) Then
                s = s.Remove(s.Length - 1, 1)
            End If

            SettingsManager.Insert("wiki.defaultaccess", s)

            Response.Redirect(String.Format("{0}pages/settings.aspx", PathHelper.RootUrl()))
        End Sub

    End Class
End Namespace
