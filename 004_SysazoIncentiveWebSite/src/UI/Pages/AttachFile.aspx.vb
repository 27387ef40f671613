Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Web.Site.Resources
Imports Sysazo.Incentive.Web.Helper
Imports System.IO

Namespace UI.Pages
Partial Class AttachFile
    Inherits PageBase

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)

        MyBase.OnInit(e)

        ' Set in OnInit, so the theme stylesheet applies on first load and on postbacks.
        lnkCss.Href = ThemeManager.GetUrl("editormenu.css")

    End Sub

    Private Sub upload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles upload.Click

        ' No file or a zero-length upload stops here with a message.
        If (file.PostedFile Is Nothing OrElse file.PostedFile.ContentLength = 0) Then

            DisplayMessage(Global.Sysazo.Incentive.Web.Site.Resources.incentive.SelectFileBeforeUploading)

            Exit Sub

        End If

        ' GetFileName drops any directory part the browser sent with the name.
        Dim shortFileName As String = Path.GetFileName(file.PostedFile.FileName)

        Dim outFilePath As String
        ' The original name is HTML-encoded before slugging; this form is what the client script
        ' receives.
        Dim shortFilePathEncoded As String = System.Web.HttpUtility.HtmlEncode(shortFileName)

        ' Only the base name goes through GetSlug; the extension is kept.
        shortFileName = Global.Sysazo.Incentive.Logic.ContentManager.GetSlug(Path.GetFileNameWithoutExtension(shortFileName), False) & Path.GetExtension(shortFileName)
        ' Text equal to the localized placeholder counts as empty.
        Dim newAltTitle As String = IIf(altTitle.Text.Equals(Global.Sysazo.Incentive.Web.Site.Resources.incentive.Title), "", altTitle.Text)
        Dim newDescription As String = IIf(description.Text.Equals(Global.Sysazo.Incentive.Web.Site.Resources.incentive.Description), "", description.Text)
        Dim baseLocation As String
        Dim randomName As String

        ' A dashless GUID names a fresh folder under the temp work directory, so same-named
        ' uploads do not collide; it is also passed to the client.
        randomName = Guid.NewGuid.ToString.Replace("-", "")

        baseLocation = String.Format("{0}work\{1}\", PathHelper.GetTempDir(False), randomName)
        Directory.CreateDirectory(baseLocation)

        outFilePath = baseLocation & shortFileName
        file.PostedFile.SaveAs(outFilePath)

        ' Calls the parent window's editor with URL, id, MIME type, description, size, alt title
        ' and name; quotes are stripped so values stay inside the single-quoted literals, while
        ' size goes in unquoted.
        Me.Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "insertimagescript",
            String.Format("window.parent.TextEditor_InsertUploadedImageAsLink('{0}', '{1}', '{2}', '{3}', {4}, '{5}', '{6}');Rebind();",
                          PathHelper.ToUrl(outFilePath),
                          randomName,
                          file.PostedFile.ContentType,
                          System.Web.HttpUtility.JavaScriptStringEncode(newDescription.Replace("""", "").Replace("'", "")),
                          file.PostedFile.ContentLength,
                          System.Web.HttpUtility.JavaScriptStringEncode(newAltTitle.Replace("""", "").Replace("'", "")),
                          shortFilePathEncoded.Replace("""", "").Replace("'", "")), True)

    End Sub
End Class
End Namespace
