' Checkbox whose client click always sets the page-wide Global_IsDirty flag, which the dirty-check
' confirm on Anchor, AnchorButton and Button reads. It also forces the "check" CSS class.
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Collections

Namespace UI.Controls
    Public Class CheckBox
        Inherits System.Web.UI.WebControls.CheckBox

#Region " Constructor "

        Public Sub New()
            MyBase.New()
        End Sub

        Private Sub TextBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            ' The flag assignment goes in front of any existing onclick script, so the page is
            ' marked as changed even if later script fails.
            If String.IsNullOrEmpty(Me.Attributes.Item("onclick")) Then
                Attributes.Add("onclick", "Global_IsDirty = true;")
            Else
                Attributes.Add("onclick", "Global_IsDirty = true;" & Attributes.Item("onclick"))
            End If

            ' Any CssClass given in markup is replaced here.
            CssClass = "check"
        End Sub

#End Region
    End Class
End Namespace
