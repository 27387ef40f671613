' Server form that always renders the fixed id and name "aspnetForm" and posts back to the exact
' URL the browser requested.
Imports System.Web.UI

Namespace UI.Controls
    Public Class Form
        Inherits System.Web.UI.HtmlControls.HtmlForm

#Region " Constructor "

        Public Sub New()
            MyBase.New()
        End Sub

#End Region

#Region " Shadows "
        Protected Overrides Sub RenderBeginTag(ByVal writer As System.Web.UI.HtmlTextWriter)
            With writer
                ' RawUrl keeps the path and query string, so a postback returns to the same URL
                ' with the same query values.
                .AddAttribute("action", Context.Request.RawUrl)
                .AddAttribute("enctype", Enctype)
                .AddAttribute("method", Method)
                .AddAttribute("id", "aspnetForm")
                .AddAttribute("name", "aspnetForm")
                ' Only the attributes added here are written, so other attributes set on the
                ' control are not rendered on the form tag.
                .RenderBeginTag("form")
            End With
        End Sub
#End Region

        ''' <summary>
        ''' The scripts of the page find the form by the id it renders.
        ''' </summary>
        Public Overrides ReadOnly Property ClientID() As String
            Get
                Return "aspnetForm"
            End Get
        End Property
    End Class
End Namespace
