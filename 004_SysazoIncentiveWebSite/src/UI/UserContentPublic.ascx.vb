Namespace UI
    ''' <summary>
    ''' The read-only template of a user profile's body (~/public/custompage/usercontentpublic.ascx),
    ''' which the user page fills through TextContent.
    ''' </summary>
    Public Class UserContentPublic
        Inherits CustomPageBase

        Protected WithEvents litBody As Literal

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            litBody.Text = TextContent
        End Sub

        Public Overrides Sub GetContent()
        End Sub

        Public Overrides Function SetContent(ByRef Message As String) As Boolean
            Return True
        End Function
    End Class
End Namespace
