' Checkbox list that always uses the "check" CSS class; item rendering is left to the base list.
Namespace UI.Controls
    Public Class CheckBoxList
        Inherits System.Web.UI.WebControls.CheckBoxList

#Region " Constructor "

        Public Sub New()
            MyBase.New()
        End Sub

#End Region

#Region " Shadows "
        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)
            ' Set after the base Init, so a CssClass from markup is overwritten.
            CssClass = "check"
        End Sub

        Protected Overrides Sub RenderItem(ByVal itemType As System.Web.UI.WebControls.ListItemType, ByVal repeatIndex As Integer, ByVal repeatInfo As System.Web.UI.WebControls.RepeatInfo, ByVal writer As System.Web.UI.HtmlTextWriter)
            MyBase.RenderItem(itemType, repeatIndex, repeatInfo, writer)
        End Sub

#End Region

    End Class
End Namespace
