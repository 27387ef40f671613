' Edits one access-control entry for a user or group as five checkboxes. Name, EntityID and Type
' persist in ViewState across postbacks, while Access is read from and written to the checkboxes
' directly. When a box changes, CheckedChanged packs the current state into an AccessControlEntry
' and raises OnAccessChange for the hosting page.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports Sysazo.Incentive.Web.Site.Helper
Imports Sysazo.Incentive.Model
Namespace UI.Controls
Partial Public Class AccessItem
    Inherits UserControlBase

#Region " Public Controls "
    ''' <summary>
    ''' Carries the full entry, with the whole mask and not only the checkbox that changed.
    ''' </summary>
    Public Event OnAccessChange(ByVal Access As AccessControlEntry)
#End Region

#Region " Public Properties "
    Public Property Name() As String
        Get
            Return ViewStateHelper.GetString(Me.ViewState, "Name")
        End Get
        Set(ByVal value As String)
            Me.ViewState("Name") = value

            ' The cell only displays the value; the getter reads ViewState, so the markup is never
            ' read back.
            Me.tdName.InnerHtml = value
        End Set
    End Property

    Public Property EntityID() As String
        Get
            Return ViewStateHelper.GetString(Me.ViewState, "EntityID")
        End Get
        Set(ByVal value As String)
            Me.ViewState("EntityID") = value
        End Set
    End Property

    Public Property Type() As Global.Sysazo.Incentive.Model.AccessType
        Get
            ' Falls back to User when nothing is stored, so an unset item builds a user entry.
            Return ViewStateHelper.GetByte(Me.ViewState, "Type", CByte(AccessType.User))
        End Get
        Set(ByVal value As AccessType)
            Me.ViewState("Type") = CInt(value)
        End Set
    End Property

    Public Property Access() As AccessMask
        Get
            ' Each checked box contributes its flag and the flags are ORed; with Read and Delete
            ' checked the result is Read Or Delete, and with none checked it is zero.
            Return CType(IIf(Me.chkRead.Checked, AccessMask.Read, 0) _
                Or IIf(Me.chkModify.Checked, AccessMask.Write, 0) _
                Or IIf(Me.chkCreate.Checked, AccessMask.Create, 0) _
                Or IIf(Me.chkDelete.Checked, AccessMask.Delete, 0) _
                Or IIf(Me.chkAdmin.Checked, AccessMask.Administer, 0), AccessMask)
        End Get
        Set(ByVal value As AccessMask)
            ' Each box is ticked only if its flag is fully set in the value, so Read Or Write
            ' ticks chkRead and chkModify and clears the other three.
            Me.chkRead.Checked = ((value And AccessMask.Read) = AccessMask.Read)
            Me.chkModify.Checked = ((value And AccessMask.Write) = AccessMask.Write)
            Me.chkCreate.Checked = ((value And AccessMask.Create) = AccessMask.Create)
            Me.chkDelete.Checked = ((value And AccessMask.Delete) = AccessMask.Delete)
            Me.chkAdmin.Checked = ((value And AccessMask.Administer) = AccessMask.Administer)
        End Set
    End Property

#End Region

#Region "Event Handlers"

    Protected Sub CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ace As AccessControlEntry

        ' User entries pass EntityID as the first constructor argument and group entries as the
        ' second. EntityID must convert to an integer, or the conversion throws.
        If Me.Type = AccessType.User Then
            ace = New AccessControlEntry(CType(Me.EntityID, Integer), Nothing, Me.Access)
        Else
            ace = New AccessControlEntry(Nothing, CType(Me.EntityID, Integer), Me.Access)
        End If


        RaiseEvent OnAccessChange(ace)
    End Sub

#End Region
End Class
End Namespace
