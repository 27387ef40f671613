' Runs a popup for finding users and user groups and gathering a list of them to hand to the host
' page. A search fills lstResult with rows whose text is the name plus a localized kind label and
' whose value is "ID,AccessType". Add copies the selected result into lstUsersToAdd unless it is
' already queued or already granted in Access, and remove drops a queued row. Each of these
' postbacks registers a startup script that reopens the popup, and OK raises AddUsers with the
' queued rows and then empties both lists.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Collections
Imports System.Collections.Generic

Namespace UI.Controls
Partial Public Class UserPicker
    Inherits UserControlBase

    ''' <summary>
    ''' Kept in view state under a key prefixed with the control ID, as the Boolean's hash code (1
    ''' for True, 0 for False), which CBool turns back into the flag. When nothing is stored the
    ''' flag reads False, so by default both kinds are searched.
    ''' </summary>
    Public Property DisableUserGroupSearch() As Boolean
        Get
            Dim o As Object = Me.ViewState(Me.ID + "_DisableUserGroupSearch")
            If o Is Nothing Then
                Return False
            End If

            Return CBool(o)
        End Get
        Set(ByVal value As Boolean)
            Me.ViewState(Me.ID + "_DisableUserGroupSearch") = value.GetHashCode()
        End Set
    End Property

    ''' <summary>
    ''' Stored the same way as DisableUserGroupSearch. If both flags are set, lnkSearch_Click
    ''' searches only users, because it tests the group flag first.
    ''' </summary>
    Public Property DisableUserSearch() As Boolean
        Get
            Dim o As Object = Me.ViewState(Me.ID + "_DisableUserSearch")
            If o Is Nothing Then
                Return False
            End If

            Return CBool(o)
        End Get
        Set(ByVal value As Boolean)
            Me.ViewState(Me.ID + "_DisableUserSearch") = value.GetHashCode()
        End Set
    End Property

    ''' <summary>
    ''' Handlers get the live lstUsersToAdd collection, and lnkOK_Click clears it right after
    ''' raising the event, so a handler must read or copy the items during the call.
    ''' </summary>
    Public Delegate Sub AddUsersEventHandler(ByVal Items As ListItemCollection)
    Public Event AddUsers As AddUsersEventHandler

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)

        ' A double-click posts back as a click on the add link (or, for the queue, the remove
        ' link), so the same handlers run. This is set in OnInit, so it is applied again on every
        ' request.
        Me.lstResult.Attributes("ondblclick") = Page.ClientScript.GetPostBackEventReference(Me.lnkAdd, "")
        Me.lstUsersToAdd.Attributes("ondblclick") = Page.ClientScript.GetPostBackEventReference(Me.lnkRemove, "")
    End Sub

    ''' <summary>
    ''' Holds the entries already granted; lnkAdd_Click checks it so they cannot be queued twice.
    ''' When nothing is stored, the getter returns a new empty list that is not saved, so only the
    ''' setter changes what is kept.
    ''' </summary>
    Public Property Access() As List(Of AccessControlEntry)
        Get
            If Not ViewState("userpicker_access") Is Nothing Then
                Return CType(ViewState("userpicker_access"), List(Of AccessControlEntry))
            Else
                Return New List(Of AccessControlEntry)()
            End If

        End Get
        Set(ByVal value As List(Of AccessControlEntry))
            ViewState("userpicker_access") = value
        End Set
    End Property

    Private Sub lnkSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSearch.Click
        Dim type As String
        Dim usersAndGroups As PagedList(Of IUserOrGroup)
        Dim userGroups As PagedList(Of UserGroup)
        Dim users As PagedList(Of User)
        Dim age As Integer
        ' The textbox can show its tooltip as a hint, and that hint text counts as an empty query.
        If txtQuery.Text.Equals(txtQuery.ToolTip) Then
            txtQuery.Text = ""
        End If
        ' Each search replaces the earlier results rather than adding to them.
        lstResult.Items.Clear()

        If DisableUserGroupSearch Then
            users = UserManager.Search(txtQuery.Text, 0, 0, age)
            If users.Count > 0 Then
                For Each user In users
                    Me.lstResult.Items.Add(New ListItem(String.Format("{0} ({1})", _
                                                                       user.Name, _
                                                                       Resources.incentive.User), String.Format("{0},{1}", _
                                                                                                                 user.ID, _
                                                                                                                 user.AccessType.ToString)))
                Next
            End If
        ElseIf DisableUserSearch Then
            userGroups = UserManager.SearchUserGroups(txtQuery.Text, 0, 0, age)
            If userGroups.Count > 0 Then
                For Each userGroup In userGroups
                    Me.lstResult.Items.Add(New ListItem(String.Format("{0} ({1})", _
                                                                       userGroup.Name, _
                                                                       Resources.incentive.UserGroup), String.Format("{0},{1}", _
                                                                                                                     userGroup.ID, _
                                                                                                                     userGroup.AccessType.ToString)))
                Next
            End If
        Else
            usersAndGroups = UserManager.SearchUsersAndGroups(txtQuery.Text, 0, 0, age)
            If usersAndGroups.Count > 0 Then
                For Each userOrGroup In usersAndGroups
                    ' Labels each row by its AccessType. For example, a group named Sales with ID
                    ' 12 becomes "Sales" followed by the localized group label in parentheses,
                    ' with the value "12,UserGroup".
                    type = IIf(userOrGroup.AccessType = AccessType.UserGroup, Resources.incentive.UserGroup, Resources.incentive.User)
                    Me.lstResult.Items.Add(New ListItem(String.Format("{0} ({1})", _
                                                                       userOrGroup.Name, _
                                                                       type), String.Format("{0},{1}", _
                                                                                            userOrGroup.ID, _
                                                                                            userOrGroup.AccessType.ToString)))
                Next
            End If
        End If

        ' Shows the search popup again after the postback so it stays open. Every handler uses the
        ' same script key, so the script is registered at most once per request.
        ScriptManager.RegisterStartupScript(Page, Me.GetType(), "onsearchscript", "Global_ShowPopup('divSearchContainer', null, 'divBackgroundDimmer', 10);", True)
    End Sub

    Private Sub lnkAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkAdd.Click
        Dim alreadyAdded As Boolean = False
        If Me.lstResult.SelectedIndex <> -1 Then
            ' For a selected value of "42,User", the second field picks whether to compare against
            ' UserID or UserGroupID, and the first field is parsed to 42. A match of either kind
            ' marks the row as already added.
            For Each ace As AccessControlEntry In Access
                If ace.UserGroupID.HasValue AndAlso _
                    lstResult.SelectedValue.Split(",")(1) = AccessType.UserGroup.ToString Then
                    If ace.UserGroupID = Integer.Parse(lstResult.SelectedValue.Split(",")(0)) Then
                        alreadyAdded = True
                        Exit For
                    End If
                End If
                If ace.UserID.HasValue AndAlso _
                    lstResult.SelectedValue.Split(",")(1) = AccessType.User.ToString Then
                    If ace.UserID = Integer.Parse(lstResult.SelectedValue.Split(",")(0)) Then
                        alreadyAdded = True
                        Exit For
                    End If
                End If
            Next

            ' A row is also refused if the same "ID,AccessType" value is already queued; both
            ' refusals show the same message.
            If Me.lstUsersToAdd.Items.FindByValue(Me.lstResult.SelectedValue) Is Nothing AndAlso Not alreadyAdded Then
                lstUsersToAdd.Items.Add(New ListItem(Me.lstResult.SelectedItem.Text, Me.lstResult.SelectedValue))
            Else
                DisplayMessage(Resources.incentive.UserAlreadyAddedToPage, True)
            End If
        End If

        ScriptManager.RegisterStartupScript(Page, Me.GetType(), "onsearchscript", "Global_ShowPopup('divSearchContainer', null, 'divBackgroundDimmer', 10);", True)
    End Sub

    Private Sub lnkRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkRemove.Click
        ' Does nothing when no row is selected, but still reopens the popup below.
        If Me.lstUsersToAdd.SelectedIndex <> -1 Then
            Me.lstUsersToAdd.Items.Remove(Me.lstUsersToAdd.SelectedItem)
        End If
        ScriptManager.RegisterStartupScript(Page, Me.GetType(), "onsearchscript", "Global_ShowPopup('divSearchContainer', null, 'divBackgroundDimmer', 10);", True)
    End Sub

    ''' <summary>
    ''' Registers no popup script, so the popup is not reopened once the selection has been handed
    ''' over.
    ''' </summary>
    Private Sub lnkOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkOK.Click
        RaiseEvent AddUsers(Me.lstUsersToAdd.Items)
        Me.lstResult.Items.Clear()
        Me.lstUsersToAdd.Items.Clear()
    End Sub
End Class
End Namespace
