' Yes/No selector built from a horizontal flow RadioButtonList with values "1" and "0", exposed as
' the Boolean Selected. The list is built in OnInit. A value set before then is held in
' m_strSelectedValue and applied when the list is built, while later sets go straight to the list.
' The initial selection is No.
Imports System.Web.UI.WebControls

Namespace UI.Controls
  Public Class TFSelector
    Inherits WebControlBase

    Private m_objRBList As RadioButtonList
    Private m_strSelectedValue As String = "0"

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
      MyBase.OnInit(e)

      CssClass = "radio"
      m_objRBList = New RadioButtonList
      With m_objRBList
        .RepeatLayout = RepeatLayout.Flow
        .RepeatDirection = RepeatDirection.Horizontal
        .Items.Add(New ListItem(Resources.incentive.Yes, "1"))
        .Items.Add(New ListItem(Resources.incentive.No, "0"))
      End With
      If Not String.IsNullOrEmpty(m_strSelectedValue) Then
        m_objRBList.SelectedValue = m_strSelectedValue
      End If
      Controls.Add(m_objRBList)
    End Sub

    Public Property Selected() As Boolean
      Get
        Return m_objRBList.SelectedValue = "1"
      End Get
      Set(ByVal value As Boolean)
        m_strSelectedValue = IIf(value, "1", "0")
        If Not m_objRBList Is Nothing Then
          m_objRBList.SelectedValue = m_strSelectedValue
        End If
      End Set
    End Property

  End Class
End Namespace
