' Drop-down list that adds nothing to the base control.
Imports System.Web.UI.WebControls

Namespace UI.Controls
    Public Class DropDownList
        Inherits System.Web.UI.WebControls.DropDownList

#Region " Constructor "

        Public Sub New()
            MyBase.New()
        End Sub

#End Region

    End Class
End Namespace
