Imports System.Web
Imports System.Web.UI
Imports Telerik.Web.UI

Namespace UI.Controls

    ''' <summary>
    ''' A file input. UploadedFile is the file posted through it, or Nothing when none was chosen.
    ''' </summary>
    Public Class Upload
        Inherits System.Web.UI.WebControls.WebControl

        ''' <summary>
        ''' Gives the file input the focus when the page loads.
        ''' </summary>
        Public Property SetFocus() As Boolean

        Public ReadOnly Property UploadedFile() As UploadedFile
            Get
                Dim objFile As HttpPostedFile = Page.Request.Files(Me.UniqueID)
                If objFile Is Nothing OrElse String.IsNullOrEmpty(objFile.FileName) Then
                    Return Nothing
                End If
                Return Telerik.Web.UI.UploadedFile.FromHttpPostedFile(objFile)
            End Get
        End Property

        Protected Overrides ReadOnly Property TagKey() As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Input
            End Get
        End Property

        Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "file")
            writer.AddAttribute(HtmlTextWriterAttribute.Name, Me.UniqueID)
            MyBase.AddAttributesToRender(writer)
        End Sub

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            ' A file is only posted by a multipart form.
            If Page.Form IsNot Nothing Then Page.Form.Enctype = "multipart/form-data"
            If SetFocus Then Page.SetFocus(Me)
        End Sub

    End Class
End Namespace
