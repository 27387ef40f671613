' Lets an administrator choose which policies apply to the Everyone entry and to each user group,
' and saves them as settings. On the first load, each group's stored comma-separated policy IDs
' are read into ViewState under "usergroup.<id>". All later edits (checking boxes, adding or
' removing groups) change only that ViewState state. Save then writes it back as
' "policy.usergroup.<id>" keys plus a "policy.usergroups" index. LoadPolicies and VerifyPolicy
' read the same ViewState lists, so the checkbox list always shows the policies of the group
' selected in lstUserGroups.
Imports Sysazo.Incentive.Logic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Site.UI.Managers

Namespace UI.Pages

    Public Class Policies : Inherits PageBase

#Region "Private Properties"

        ''' <summary>
        ''' Holds the non-Everyone values of lstUserGroups as filled by UpdateUserGroups; it lives
        ''' in ViewState so it survives postbacks.
        ''' </summary>
        Private Property UserGroups() As List(Of String)
            Get
                Return CType(ViewState("UserGroups"), List(Of String))
            End Get
            Set(ByVal value As List(Of String))
                ViewState("UserGroups") = value
            End Set
        End Property

#End Region

        Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
            MyBase.OnPreInit(e)

            With CType(Master, MasterPageBase)
                .SelectedMenu = "settings"
                .BodyCssClass = "settings policies"
                .HelpID = "policies"
            End With

            ' Runs after the master page is configured, so the menu and help settings are already
            ' in place when the access check runs.
            CheckPageAccess(True)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            MyBase.OnLoad(e)

            'set page title, meta description and keywords
            Web.Helper.ContentHelper.SetMetaInformation(Page, Nothing, Resources.incentive.Policies, Nothing)

            btnCancel.HRef = String.Format("{0}settings", Web.Helper.PathHelper.RootUrl())

            If Not Page.IsPostBack Then
                lstUserGroups.Items.Add(New ListItem(Resources.incentive.Everyone, "default"))
                ' An empty setting splits into one empty string, which fails IsNumeric, so no
                ' groups are added.
                For Each strId As String In SettingsManager.Get("policy.usergroups", "").Split(","c)

                    If Not strId.Equals("default") AndAlso IsNumeric(strId) Then
                        Dim objUserGroup As UserGroup = UserManager.GetUserGroup(Int32.Parse(strId))
                        If objUserGroup IsNot Nothing Then
                            lstUserGroups.Items.Add(New ListItem(objUserGroup.Name, objUserGroup.ID.ToString))
                        End If
                        ' The policy list is cached even when GetUserGroup returns Nothing; the
                        ' group then gets no list entry, but Save can still read its cached
                        ' policies.
                        ViewState("usergroup." & strId) = SettingsManager.Get("policy.usergroup." & strId, "").Split(","c).ToList
                    End If
                Next

                UpdateUserGroups()
                lstUserGroups.SelectedIndex = 0
                ' No list exists yet for "default" at this point, so VerifyPolicy returns True and
                ' every box starts checked until the state is settled below.
                LoadPolicies("default")

                'select the default policies if not set yet
                If String.IsNullOrEmpty(SettingsManager.Get("policy.usergroup.default", "")) Then
                    ' With no stored setting, Everyone starts with the policies flagged IsDefault.
                    ' Save stores "none" for an empty selection, so this branch is not hit again
                    ' after a save.
                    UpdatePolicy("default", True)
                Else
                    ' A stored "none" becomes the list {"none"}, which matches no policy ID, so
                    ' all boxes end up unchecked.
                    ViewState("usergroup.default") = SettingsManager.Get("policy.usergroup.default", "").Split(","c).ToList
                End If

                'check all selected policies
                For Each Item As ListItem In chkPolicies.Items
                    Item.Selected = VerifyPolicy("default", Item.Value)
                Next

            End If

        End Sub


        Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click

            ' Only opens the client-side popup; the chosen users come back through
            ' ctlUserPicker_AddUsers.
            ScriptManager.RegisterClientScriptBlock(Page, Me.GetType(), "showpopup", "Global_ShowPopup('divSearchContainer', null, 'divBackgroundDimmer');", True)


        End Sub
        Private Sub ctlUserPicker_AddUsers(ByVal Items As System.Web.UI.WebControls.ListItemCollection) Handles ctlUserPicker.AddUsers
            Dim strKey As String

            For Each Item As ListItem In Items
                ' Only the part before the first comma of the picker value is used as the group
                ' key.
                strKey = Item.Value.Split(","c)(0)
                lstUserGroups.Items.Add(New ListItem(Item.Text, strKey))
                UpdatePolicy(strKey, True)
            Next

            UpdateUserGroups()
        End Sub

        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click

            Dim aryUserGroupIDs As New List(Of String)

            ' Pending removals are deleted before the inserts below, so a group that was removed
            ' and then added again is written back.
            If ViewState("remove") IsNot Nothing AndAlso Not String.IsNullOrEmpty(ViewState("remove").ToString) Then
                ' RemoveEmptyEntries drops empty IDs, such as the one left when Remove ran with
                ' nothing selected.
                For Each strUserGroupID As String In ViewState("remove").ToString.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
                    SettingsManager.Remove("policy.usergroup." & strUserGroupID)
                Next
            End If

            For Each Item As ListItem In lstUserGroups.Items
                If ViewState("usergroup." & Item.Value) IsNot Nothing AndAlso CType(ViewState("usergroup." & Item.Value), List(Of String)).Count > 0 Then
                    ' For example, a list {"a","b"} for group 7 is stored as "policy.usergroup.7"
                    ' = "a,b". Groups with an empty list are deleted rather than stored empty.
                    SettingsManager.Insert("policy.usergroup." & Item.Value, Join(CType(ViewState("usergroup." & Item.Value), List(Of String)).ToArray, ","))
                    aryUserGroupIDs.Add(Item.Value)
                Else
                    SettingsManager.Remove("policy.usergroup." & Item.Value)
                End If
            Next

            If String.IsNullOrEmpty(SettingsManager.Get("policy.usergroup.default", "")) Then
                ' Marks an empty Everyone selection explicitly, so OnLoad does not reset it to the
                ' IsDefault policies.
                SettingsManager.Insert("policy.usergroup.default", "none")
            End If

            SettingsManager.Insert("policy.usergroups", Join(aryUserGroupIDs.ToArray(), ","))

            ' Redirects on the client through a registered script instead of on the server.
            ScriptManager.RegisterClientScriptBlock(Page, Me.GetType(), "redirect", "window.location.href = '" & Web.Helper.PathHelper.RootUrl() & "pages/settings.aspx';", True)
        End Sub

        Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click

            'removes the user group
            If ViewState("usergroup." & lstUserGroups.SelectedValue) IsNot Nothing Then
                ViewState("usergroup." & lstUserGroups.SelectedValue) = Nothing
            End If

            If ViewState("remove") IsNot Nothing AndAlso Not String.IsNullOrEmpty(ViewState("remove").ToString) Then
                ViewState("remove") = String.Format("{0},{1}", ViewState("remove").ToString, lstUserGroups.SelectedValue)
            Else
                ViewState("remove") = lstUserGroups.SelectedValue
            End If

            ' Index 0 is Everyone, which is never taken out of the list. Removing it only clears
            ' its policies, so Save deletes its setting and then stores "none".
            If lstUserGroups.SelectedIndex > 0 Then
                lstUserGroups.Items.Remove(lstUserGroups.SelectedItem)
            End If

            UpdateUserGroups()
        End Sub

        Private Sub lstUserGroups_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstUserGroups.SelectedIndexChanged
            LoadPolicies(lstUserGroups.SelectedValue)
        End Sub

        Private Sub chkPolicies_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPolicies.TextChanged
            UpdatePolicy(lstUserGroups.SelectedValue, False)
        End Sub

        Private Sub LoadPolicies(ByVal strUserGroupID As String)
            chkPolicies.Items.Clear()

            For Each Policy As PolicyManager.PolicyItem In PolicyManager.Policies.Values
                Dim NewItem As New ListItem
                With NewItem
                    .Text = PolicyManager.GetName(Policy.ID)
                    .Value = Policy.ID
                    .Selected = VerifyPolicy(strUserGroupID, Policy.ID)
                End With
                chkPolicies.Items.Add(NewItem)

            Next

        End Sub

        Private Sub UpdateUserGroups()

            Dim aryUserGroupList As New List(Of String)
            For Each Item As ListItem In lstUserGroups.Items
                ' This is a substring test, so any value that contains "default" is left out.
                If Not Item.Value.Contains("default") Then
                    aryUserGroupList.Add(Item.Value)
                End If
            Next

            UserGroups = aryUserGroupList

        End Sub

        Private Sub UpdatePolicy(ByVal strUserGroupID As String, ByVal blnSetDefault As Boolean)

            Dim aryPolicies As New List(Of String)

            For Each Item As ListItem In chkPolicies.Items
                ' Without blnSetDefault, the current checkbox state is saved. With it, only
                ' policies flagged IsDefault are kept, whatever is checked.
                If Not blnSetDefault Then
                    If Item.Selected Then
                        aryPolicies.Add(Item.Value)
                    End If
                Else
                    If PolicyManager.Policies.ContainsKey(Item.Value) Then
                        If PolicyManager.Policies(Item.Value).IsDefault Then
                            aryPolicies.Add(Item.Value)
                        End If
                    End If

                End If

            Next

            ViewState("usergroup." & strUserGroupID) = aryPolicies

        End Sub

        Private Function VerifyPolicy(ByVal strUserGroupID As String, ByVal strPolicyID As String) As Boolean

            If ViewState("usergroup." & strUserGroupID) Is Nothing Then
                ' A group with no stored list counts as having every policy.
                Return True
            Else
                Return CType(ViewState("usergroup." & strUserGroupID), List(Of String)).Contains(strPolicyID)
            End If

        End Function

    End Class

End Namespace
