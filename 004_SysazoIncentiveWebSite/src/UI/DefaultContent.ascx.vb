Namespace UI
    ''' <summary>
    ''' The template loaded for content without a custom page template
    ''' (~/public/custompage/DefaultContent.ascx): the body in one editor.
    ''' </summary>
    Public Class DefaultContent
        Inherits CustomPageBase

        Protected WithEvents ctlEditor As Controls.Editor

        Public Overrides Sub GetContent()
            ctlEditor.Content = TextContent
        End Sub

        Public Overrides Function SetContent(ByRef Message As String) As Boolean
            TextContent = ctlEditor.Content
            Return True
        End Function
    End Class
End Namespace
