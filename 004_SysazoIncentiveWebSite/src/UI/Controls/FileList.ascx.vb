' Lists the file items stored under the current content and lets users with write or create rights
' upload new ones, optionally unpacking a zip archive. OnInit builds the menu, shows or hides the
' upload panel by access rights, and binds the children through LoadFiles. ItemDataBound then
' fills each row and sets the edit and delete links by the rights on that file. Upload, delete and
' like handlers each change data through ContentManager and then call LoadFiles again, so the list
' shows the change in the same response.
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Content = Sysazo.Incentive.Model.Content
Imports Sysazo.Incentive.Web.Site.Helper
Imports Sysazo.Incentive.Web.Site.Resources
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.UI.Managers
Imports File = Sysazo.Incentive.Model.File

Namespace UI.Controls
    Partial Public Class FileList
        Inherits UserControlBase

        Public Sub New()
            ' The upload click handler is wired inside the Init event rather than by Handles, so
            ' it is attached when the base OnInit raises Init, before the rest of OnInit runs.
            AddHandler Me.Init, Sub() AddHandler lnkUploadFile.Click, AddressOf lnkUploadFile_Click
        End Sub

#Region " Life Cycle "
        '************************************************************
        ' Life Cycle
        '************************************************************

        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)
            ' The first menu item is a plain heading with only its text set.
            menu.Items.Add(New MenuItem(Nothing, Resources.incentive.Files, Nothing, Nothing, Nothing, Nothing))

            Dim blnCanUpload As Boolean = (ContentManager.HasAccess(CurrentContent.ID, AccessMask.Write) Or ContentManager.HasAccess(CurrentContent.ID, AccessMask.Create))

            ' show upload controls if user has edit rights
            If blnCanUpload Then
                Dim itmCreate As New MenuItem()

                ' Shows the hidden upload panel on the client only; return false stops the "#"
                ' link from navigating.
                itmCreate.ClientClick = String.Format("document.getElementById('{0}').style.display='';return false;", divNewFile.ClientID)
                itmCreate.Url = "#"
                itmCreate.Text = Resources.incentive.AddFile

                menu.Items.Add(itmCreate)

            End If

            ' Users without rights get neither the panel nor its cancel link rendered, matching
            ' the menu item that is only added for them.
            anchorCancel.Visible = blnCanUpload
            divNewFile.Visible = blnCanUpload
            anchorCancel.Attributes("onclick") = String.Format("document.getElementById('{0}').style.display='none';return false;", divNewFile.ClientID)


            LoadFiles(ContentManager.GetChildren(CurrentContent.ID, ContentType.File))
        End Sub

#End Region

#Region " Private Methods "

        Private Sub LoadFiles(ByVal colFiles As IList(Of Content))
            ' With no files the info message is shown and the repeater is not bound.
            If colFiles.Count = 0 Then
                divFileInfo.Visible = True
            Else
                divFileInfo.Visible = False

                repFiles.DataSource = colFiles
                repFiles.DataBind()
            End If
        End Sub

#End Region

#Region " Protected Event Handlers "
        '************************************************************
        ' Protected Event Handlers
        '************************************************************
        Private Sub repFiles_ItemDataBound(sender As Object, e As RepeaterItemEventArgs) Handles repFiles.ItemDataBound
            ' Header, footer and separator rows are skipped; only data rows hold a file.
            If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
                Dim objFile As File = CType(e.Item.DataItem, File)

                If Not String.IsNullOrEmpty(objFile.Summary) Then
                    ' URLs in the summary become links; an empty summary leaves the literal as the
                    ' markup defines it.
                    CType(e.Item.FindControl("litDesc"), Literal).Text = StringHelper.ConvertUrlsToLinks(objFile.Summary)
                End If

                With CType(e.Item.FindControl("anchorFile"), HtmlAnchor)
                    .InnerText = objFile.Title

                    ' Without a relative URL the anchor gets no href and shows only the title.
                    If Not String.IsNullOrEmpty(objFile.RelativeUrl) Then
                        .HRef = PathHelper.ResolveUrl(objFile.RelativeUrl)
                    End If

                    .Target = "_blank"
                    .Title = objFile.Title
                End With

                With CType(e.Item.FindControl("anchorEdit"), HtmlAnchor)
                    .Visible = ContentManager.HasAccess(objFile.ID, AccessMask.Write)
                    ' The edit page is addressed by slug, while delete and likes use the numeric
                    ' ID.
                    .HRef = String.Format("{0}pages/fileedit.aspx?id={1}", PathHelper.RootUrl(), objFile.Slug)
                End With

                CType(e.Item.FindControl("spanByline"), HtmlGenericControl).InnerHtml = PageHelper.GetChangedBy(objFile.CreatedBy, objFile.CreatedName, objFile.Created)

                With CType(e.Item.FindControl("lnkDelete"), LinkButton)
                    .Text = Resources.incentive.Delete
                    ' The ID travels in CommandArgument so lnkDelete_Click knows which file to
                    ' delete; declining the browser confirm cancels the postback.
                    .CommandArgument = objFile.ID.ToString()
                    .Attributes("onclick") = String.Format("return window.confirm('{0}')", Resources.incentive.DeleteFile)
                    .Visible = ContentManager.HasAccess(objFile.ID, AccessMask.Delete)

                End With

                With CType(e.Item.FindControl("ctlLikes"), Likes)
                    .ItemID = objFile.ID
                End With


            End If
        End Sub

        ''' <summary>
        ''' Stores the uploaded file under the current content, with the description as its
        ''' summary. A .zip file with "uncompress" checked is unpacked and each of its files stored.
        ''' </summary>
        Private Sub lnkUploadFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim objUpload As Telerik.Web.UI.UploadedFile = ctlUpload.UploadedFile
            ' UploadedFile is Nothing when no file was posted.
            If objUpload Is Nothing Then
                DisplayMessage(Resources.incentive.SelectFileBeforeUploading, True)
                Return
            End If

            ' A fresh unique folder keeps same-named files from different uploads apart; True
            ' overwrites any file already at that path.
            Dim objDirectory As IO.DirectoryInfo = FileManager.CreateUniqueTempDirectory()
            Dim strPath As String = IO.Path.Combine(objDirectory.FullName, objUpload.GetName())
            objUpload.SaveAs(strPath, True)

            Try
                ' Only a .zip extension, compared in lower case, triggers unpacking; other
                ' archives are stored as one file.
                If chkUncompress.Checked AndAlso objUpload.GetExtension().ToLower() = ".zip" Then
                    Dim strFolder As String = IO.Path.Combine(objDirectory.FullName, "unzip")
                    Dim objZip As New ICSharpCode.SharpZipLib.Zip.FastZip()
                    objZip.ExtractZip(strPath, strFolder, Nothing)
                    ' AllDirectories flattens the archive: docs/a.pdf is added with title a.pdf.
                    ' Its type is looked up from the path, since the browser's type describes only
                    ' the zip.
                    For Each strFile As String In IO.Directory.GetFiles(strFolder, "*", IO.SearchOption.AllDirectories)
                        AddFile(strFile, Global.Sysazo.Incentive.Helpers.FileHelper.GetMimeType(strFile))
                    Next
                Else
                    ' A single file keeps the content type the browser reported.
                    AddFile(strPath, objUpload.ContentType)
                End If
            Catch exc As Exception
                ' Each file is inserted on its own, so a failure partway through a zip keeps the
                ' files already inserted.
                LoggingManager.Log("Error uploading file", exc)
                DisplayMessage(Resources.incentive.CouldNotAttachFile, True)
            End Try

            ' Runs after success and failure alike, clearing the description and rebinding the
            ' list.
            txtDescription.Text = ""
            LoadFiles(ContentManager.GetChildren(CurrentContent.ID, ContentType.File))
        End Sub

        Private Sub AddFile(ByVal FilePath As String, ByVal MimeType As String)
            Dim objFile As New File
            With objFile
                .ParentID = CurrentContent.ID
                ' Title is the bare file name without its folder; the summary is shared by every
                ' file from one upload.
                .Title = IO.Path.GetFileName(FilePath)
                .Summary = txtDescription.Text
                .MimeType = MimeType
                ' CInt throws OverflowException above Int32.MaxValue bytes, which the caller's
                ' Catch reports as a failed attach.
                .Size = CInt(New IO.FileInfo(FilePath).Length)
                .UploadedPath = FilePath
            End With
            ContentManager.Insert(objFile, True)
        End Sub

        Public Sub lnkDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)

            Dim lnkDelete As LinkButton = CType(sender, LinkButton)

            Try
                ' A non-numeric CommandArgument throws here and is reported by the same Catch as a
                ' failed delete.
                ContentManager.Delete(Int32.Parse(lnkDelete.CommandArgument), True)
                ' Takes the link's parent control out of its own parent's control collection
                ' before the list is rebound below.
                lnkDelete.Parent.Parent.Controls.Remove(lnkDelete.Parent)
            Catch exc As Exception
                LoggingManager.Log("Error removing file", exc)
                DisplayMessage(Resources.incentive.AnErrorHasOccurred, True)
            End Try

            LoadFiles(ContentManager.GetChildren(CurrentContent.ID, ContentType.File))
        End Sub

        Public Sub lnkLike_Click(ByVal sender As Object, ByVal e As System.EventArgs)

            Dim lnkLike As LinkButton = CType(sender, LinkButton)
            Dim intID As Integer = Int32.Parse(lnkLike.CommandArgument)
            ' Flips the current user's like state on the file whose ID the link carries.
            Dim blnIsLiked As Boolean = ContentManager.IsLiked(intID)

            If blnIsLiked Then
                ContentManager.Unlike(intID)
            Else
                ContentManager.Like(intID)
            End If

            LoadFiles(ContentManager.GetChildren(CurrentContent.ID, ContentType.File))

        End Sub


#End Region

    End Class

End Namespace
