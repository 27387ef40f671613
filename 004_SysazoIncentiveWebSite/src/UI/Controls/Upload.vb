Imports System.Web
Imports System.Web.UI
Imports Telerik.Web.UI

Namespace UI.Controls

    ''' <summary>
    ''' A file input. UploadedFile is the file posted through it, or Nothing when none was chosen.
    ''' </summary>
    Public Class Upload
        Inherits UserControlBase

        ''' <summary>
        ''' Gives the file input the focus when the page loads.
        ''' </summary>
        Public Property SetFocus() As Boolean

        Public ReadOnly Property UploadedFile() As UploadedFile
            Get
                Dim objFile As HttpPostedFile = Request.Files(Me.UniqueID)
                If objFile Is Nothing OrElse String.IsNullOrEmpty(objFile.FileName) Then
                    Return Nothing
                End If
                Return Telerik.Web.UI.UploadedFile.FromHttpPostedFile(objFile)
            End Get
        End Property

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            ' A file is only posted by a multipart form.
            If Page.Form IsNot Nothing Then Page.Form.Enctype = "multipart/form-data"
            If SetFocus Then Page.SetFocus(Me.ClientID)
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            writer.Write("<input type=""file"" name=""{0}"" id=""{1}"" />", Me.UniqueID, Me.ClientID)
        End Sub

    End Class
End Namespace
