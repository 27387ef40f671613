Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model

Namespace UI.Controls

    ''' <summary>
    ''' Edits an access list: one AccessItem row (~/controls/accessitem.ascx) per user or group, and
    ''' a UserPicker (~/controls/userpicker.ascx) that adds users and groups with read access.
    ''' </summary>
    Public Class PermissionEditor
        Inherits UserControlBase

        ''' <summary>
        ''' Holds one AccessItem row per entry. AddItems clears and refills it, so
        ''' CreateChildControls must have created it before AddItems runs.
        ''' </summary>
        Private m_plhItems As PlaceHolder

        ''' <summary>
        ''' The entries as "Type,ID,Mask" (Type an AccessType name); kept in view state.
        ''' </summary>
        Private Property Entries() As List(Of String)
            Get
                ' With nothing stored, the getter hands out a new empty list that is not saved.
                ' Callers therefore change the list they get and assign it back through the
                ' setter, as every handler here does.
                Dim o As Object = ViewState("entries")
                If o Is Nothing Then Return New List(Of String)
                Return CType(o, List(Of String))
            End Get
            Set(ByVal value As List(Of String))
                ViewState("entries") = value
            End Set
        End Property

        ''' <summary>
        ''' A UserID takes precedence over a UserGroupID, and an entry with neither is dropped. A
        ''' user with ID 5 becomes "User,5," followed by the mask's integer value.
        ''' </summary>
        Public Sub SetAccessList(ByVal AccessList As IList(Of AccessControlEntry))
            Dim colEntries As New List(Of String)
            If AccessList IsNot Nothing Then
                For Each ace As AccessControlEntry In AccessList
                    If ace.UserID.HasValue Then
                        colEntries.Add(String.Format("{0},{1},{2}", AccessType.User, ace.UserID.Value, CInt(ace.AccessMask)))
                    ElseIf ace.UserGroupID.HasValue Then
                        colEntries.Add(String.Format("{0},{1},{2}", AccessType.UserGroup, ace.UserGroupID.Value, CInt(ace.AccessMask)))
                    End If
                Next
            End If
            Entries = colEntries
            ' EnsureChildControls creates the placeholder first. If it runs CreateChildControls,
            ' that method already calls AddItems, and the second AddItems clears and rebuilds the
            ' same rows.
            EnsureChildControls()
            AddItems()
        End Sub

        ''' <summary>
        ''' Reverses the entry format: any type other than the User name is read as a user group,
        ''' and the mask is rebuilt from its integer value.
        ''' </summary>
        Public Function GetAccessList() As List(Of AccessControlEntry)
            Dim colAcl As New List(Of AccessControlEntry)
            For Each strEntry As String In Entries
                Dim arrEntry() As String = strEntry.Split(","c)
                Dim intID As Integer = Integer.Parse(arrEntry(1))
                Dim enmMask As AccessMask = CType(Integer.Parse(arrEntry(2)), AccessMask)
                If arrEntry(0) = AccessType.User.ToString() Then
                    colAcl.Add(New AccessControlEntry(intID, Nothing, enmMask))
                Else
                    colAcl.Add(New AccessControlEntry(Nothing, intID, enmMask))
                End If
            Next
            Return colAcl
        End Function

        Protected Overrides Sub CreateChildControls()
            m_plhItems = New PlaceHolder()
            m_plhItems.ID = "plhItems"
            Controls.Add(New LiteralControl("<table class=""permissions""><tr><th></th><th>Read</th><th>Modify</th><th>Create</th><th>Delete</th><th>Administer</th></tr>"))
            Controls.Add(m_plhItems)
            ' The link calls Global_ShowPopup for divSearchContainer and returns false, so the
            ' browser does not follow the "#".
            Controls.Add(New LiteralControl("</table><a href=""#"" onclick=""Global_ShowPopup('divSearchContainer', null, 'divBackgroundDimmer', 10);return false;"">Add users or groups</a>"))

            ' The picker gets a fixed ID and its handler on every creation, so its AddUsers event
            ' can be raised on the postback that adds users.
            Dim ctlPicker As UserPicker = CType(Page.LoadControl("~/controls/userpicker.ascx"), UserPicker)
            ctlPicker.ID = "ctlUserPicker"
            AddHandler ctlPicker.AddUsers, AddressOf ctlPicker_AddUsers
            Controls.Add(ctlPicker)

            ' Rows are rebuilt from the stored entries each time the tree is created, so the
            ' posted-back AccessItem rows exist again and can raise OnAccessChange.
            AddItems()
        End Sub

        Private Sub AddItems()
            m_plhItems.Controls.Clear()
            Dim intIndex As Integer = 0
            For Each strEntry As String In Entries
                Dim arrEntry() As String = strEntry.Split(","c)
                Dim ctlItem As AccessItem = CType(Page.LoadControl("~/controls/accessitem.ascx"), AccessItem)
                ' IDs follow list position, so a row keeps its ID across postbacks as long as the
                ' entries keep their order.
                ctlItem.ID = "ctlItem" & intIndex.ToString()
                m_plhItems.Controls.Add(ctlItem)
                With ctlItem
                    .Type = CType([Enum].Parse(GetType(AccessType), arrEntry(0)), AccessType)
                    .EntityID = arrEntry(1)
                    ' GetName falls back to the ID as text when the user or group is not found.
                    .Name = GetName(.Type, Integer.Parse(arrEntry(1)))
                    .Access = CType(Integer.Parse(arrEntry(2)), AccessMask)
                End With
                AddHandler ctlItem.OnAccessChange, AddressOf ctlItem_OnAccessChange
                intIndex += 1
            Next
        End Sub

        Private Function GetName(ByVal Type As AccessType, ByVal ID As Integer) As String
            If Type = AccessType.User Then
                Dim objUser As User = UserManager.Get(ID)
                If objUser IsNot Nothing Then Return objUser.Name
            Else
                Dim objGroup As UserGroup = UserManager.GetUserGroup(ID)
                If objGroup IsNot Nothing Then Return objGroup.Name
            End If
            Return ID.ToString()
        End Function

        ''' <summary>
        ''' Finds the entry with the same type and ID and replaces only its mask: a change for group
        ''' 3 rewrites "UserGroup,3,old" as "UserGroup,3,new". A type and ID that are not in the
        ''' list leave it unchanged.
        ''' </summary>
        Private Sub ctlItem_OnAccessChange(ByVal Access As AccessControlEntry)
            Dim colEntries As List(Of String) = Entries
            Dim strType As String = If(Access.UserID.HasValue, AccessType.User.ToString(), AccessType.UserGroup.ToString())
            Dim intID As Integer = If(Access.UserID.HasValue, Access.UserID.Value, Access.UserGroupID.GetValueOrDefault())
            For i As Integer = 0 To colEntries.Count - 1
                Dim arrEntry() As String = colEntries(i).Split(","c)
                If arrEntry(0) = strType AndAlso arrEntry(1) = intID.ToString() Then
                    colEntries(i) = String.Format("{0},{1},{2}", strType, intID, CInt(Access.AccessMask))
                End If
            Next
            Entries = colEntries
        End Sub

        ''' <summary>
        ''' Each item value is "ID,AccessType" (see UserPicker); entries already in the list are
        ''' skipped.
        ''' </summary>
        Private Sub ctlPicker_AddUsers(ByVal Items As ListItemCollection)
            Dim colEntries As List(Of String) = Entries
            For Each objItem As ListItem In Items
                Dim arrValue() As String = objItem.Value.Split(","c)
                ' The picker's "ID,Type" is turned round into the "Type,ID," prefix of an entry.
                ' The trailing comma keeps "User,7," from matching "User,70,…", so only exact
                ' duplicates are skipped.
                Dim strPrefix As String = String.Format("{0},{1},", arrValue(1), arrValue(0))
                If Not colEntries.Exists(Function(x) x.StartsWith(strPrefix)) Then
                    ' New users and groups start with read access only.
                    colEntries.Add(strPrefix & CInt(AccessMask.Read).ToString())
                End If
            Next
            Entries = colEntries
            ' Rebuild the rows so the additions appear in this response.
            AddItems()
        End Sub

    End Class
End Namespace
