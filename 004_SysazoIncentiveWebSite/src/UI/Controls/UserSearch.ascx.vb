' Lets a page search for either users or user groups and build a list of selected ones, which it
' can preload and read back as group objects or as a comma-separated ID string. Search results go
' into lstAvailableRecords, and add and remove move single items into and out of
' lstSelectedRecords. Item values hold only the numeric ID, with no kind. The two Disable flags
' decide which kind a search returns and whether the kind selector is shown.
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model

Namespace UI.Controls
Partial Public Class UserSearch
    Inherits UserControlBase
    ''' <summary>
    ''' Saved as the Boolean's hash code (1 or 0) and read back with CBool; when it is absent the
    ''' flag reads False.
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
    ''' Takes priority: when it is set, btnSearch_Click searches groups, even if
    ''' DisableUserGroupSearch is also set.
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
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' Setup runs only on the first request, and the selector items are expected to come back
        ' on postbacks through view state.
        If Not Page.IsPostBack Then
            Me.lstAvailableRecords.Attributes.Add("ondblclick", Page.ClientScript.GetPostBackEventReference(Me.btnAdd, ""))
            Me.lstSelectedRecords.Attributes.Add("ondblclick", Page.ClientScript.GetPostBackEventReference(Me.btnRemove, ""))
            ' The kind selector appears only when both kinds can be searched; the value "0" means
            ' users and "1" means groups.
            If Not DisableUserGroupSearch AndAlso Not DisableUserSearch Then
                Me.lstType.Items.Add(New ListItem(Resources.incentive.Users, "0"))
                Me.lstType.Items.Add(New ListItem(Resources.incentive.UserGroups, "1"))
            Else
                Me.lstType.Visible = False
            End If
        End If
    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Me.lstAvailableRecords.Items.Clear()
        ' Users are searched when group search is disabled or "0" is chosen, unless user search is
        ' disabled. For example, with no flags set and "1" chosen, or with DisableUserSearch set,
        ' groups are searched.
        If (DisableUserGroupSearch OrElse Me.lstType.SelectedValue = "0") AndAlso Not DisableUserSearch Then
            For Each user As User In UserManager.Search(txtSearch.Text.Trim, 0, 0, Nothing)
                Me.lstAvailableRecords.Items.Add(New ListItem(user.Name, user.ID.ToString))
            Next
        Else
            For Each userGroup As UserGroup In UserManager.SearchUserGroups(txtSearch.Text.Trim, 0, 0, 0)
                Me.lstAvailableRecords.Items.Add(New ListItem(userGroup.Name, userGroup.ID.ToString))
            Next
        End If
    End Sub

    Private Sub AddToList()
        ' Skips an item whose ID is already in the selected list, so adding here never creates a
        ' duplicate.
        If Me.lstAvailableRecords.SelectedIndex <> -1 AndAlso Me.lstSelectedRecords.Items.FindByValue(Me.lstAvailableRecords.SelectedItem.Value) Is Nothing Then
            Me.lstSelectedRecords.Items.Add(New ListItem(Me.lstAvailableRecords.SelectedItem.Text, Me.lstAvailableRecords.SelectedItem.Value))
        End If
    End Sub
    Private Sub RemoveFromList()
        Me.lstSelectedRecords.Items.Remove(Me.lstSelectedRecords.SelectedItem)
    End Sub

    Public Sub ResetAvailableRecords()
        Me.lstAvailableRecords.Items.Clear()
    End Sub

    Public Sub ResetSelectedRecords()
        Me.lstSelectedRecords.Items.Clear()
    End Sub


    ''' <summary>
    ''' Appends without clearing or checking for duplicates, so call ResetSelectedRecords first to
    ''' replace the selection.
    ''' </summary>
    Public Sub LoadUserGroups(ByVal colUserGroups As IList(Of UserGroup))
        For Each userGroup As UserGroup In colUserGroups
            Me.lstSelectedRecords.Items.Add(New ListItem(userGroup.Name, userGroup.ID.ToString))
        Next
    End Sub

    Public Sub LoadUserGroups(ByVal strUsers As String)
        Dim colUserGroups As New Generic.List(Of UserGroup)
        ' Drops empty entries, non-numeric parts and IDs with no matching group. For example,
        ' "3,,x,7" loads groups 3 and 7 if both exist. This also accepts the trailing comma that
        ' GetUserGroupsString writes.
        For Each strUserID As String In strUsers.Split(",".ToArray, StringSplitOptions.RemoveEmptyEntries)
            Dim userID As Integer
            If Integer.TryParse(strUserID, userID) Then
                Dim userGroup As UserGroup = UserManager.GetUserGroup(userID)
                If Not userGroup Is Nothing Then
                    colUserGroups.Add(userGroup)
                End If
            End If
        Next

        LoadUserGroups(colUserGroups)
    End Sub

    Public Sub LoadUsers(ByVal colUsers As IList(Of User))
        For Each user As User In colUsers
            Me.lstSelectedRecords.Items.Add(New ListItem(user.Name, user.ID.ToString))
        Next
    End Sub

    ''' <summary>
    ''' Treats every selected value as a group ID, so it assumes the list was filled with groups.
    ''' Integer.Parse throws on a value that is not numeric, and IDs that match no group are left
    ''' out.
    ''' </summary>
    Public Function GetUserGroups() As IList(Of UserGroup)
        Dim userGroups As New Generic.List(Of UserGroup)
        Dim userGroup As UserGroup
        For Each item As ListItem In Me.lstSelectedRecords.Items
            userGroup = UserManager.GetUserGroup(Integer.Parse(item.Value))
            If Not userGroup Is Nothing Then
                userGroups.Add(userGroup)
            End If
        Next

        Return userGroups
    End Function

    ''' <summary>
    ''' Writes each ID followed by a comma, for example "3,7,", or returns an empty string when no
    ''' ID resolves to a group. The result can be passed back to LoadUserGroups(String).
    ''' </summary>
    Public Function GetUserGroupsString() As String
        Dim strUserGroups As String = ""
        Dim userGroup As UserGroup
        For Each item As ListItem In Me.lstSelectedRecords.Items
            userGroup = UserManager.GetUserGroup(Integer.Parse(item.Value))
            If Not userGroup Is Nothing Then
                strUserGroups = strUserGroups & userGroup.ID & ","
            End If
        Next

        Return strUserGroups
    End Function

    Private Sub btnAdd_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        AddToList()
    End Sub

    Private Sub btnRemove_Click1(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        RemoveFromList()
    End Sub
End Class
End Namespace
