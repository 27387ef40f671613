Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports Telerik.Web.UI

Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.Helper

Namespace UI.Pages

  Partial Public Class UploadFlash
      Inherits PageBase

      Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
      Protected WithEvents lnkCss As System.Web.UI.HtmlControls.HtmlLink
      Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm
      Protected WithEvents ctlSM As System.Web.UI.ScriptManager
      Protected WithEvents Localize1 As System.Web.UI.WebControls.Localize

      Protected WithEvents ctlUpload As Sysazo.Incentive.Web.Site.UI.Controls.Upload
      Protected WithEvents txtDescription As System.Web.UI.WebControls.TextBox
      Protected WithEvents lnkUpload As System.Web.UI.WebControls.LinkButton

      Private m_strAction As String

      Protected Overrides Sub OnInit(ByVal e As EventArgs)

          MyBase.OnInit(e)

          lnkCss.Href = String.Format("{0}incentive.css", Sysazo.Incentive.Web.UI.Managers.ThemeManager.CurrentThemeUrl)

      End Sub

      Protected Overrides Sub OnLoad(ByVal e As EventArgs)

          m_strAction = Request.QueryString("action")

          MyBase.OnLoad(e)

          ' On first load, focus goes to the upload control and the button text comes from
          ' resources.
          If Not Page.IsPostBack Then
              ctlUpload.SetFocus = True
              lnkUpload.Text = Sysazo.Incentive.Web.Site.Resources.incentive.Upload
          End If
      End Sub


    Private Sub lnkUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkUpload.Click

        ' Stops with a message when nothing was posted or the first file has an empty name. Only
        ' Request.Files(0) is ever used.
        If Request.Files.Count = 0 OrElse String.IsNullOrEmpty(Request.Files(0).FileName) Then
            DisplayMessage(Sysazo.Incentive.Web.Site.Resources.incentive.SelectFileBeforeUploading)
            Exit Sub
        End If

        ' Wraps the posted file in Telerik's UploadedFile so it can be saved with SaveAs.
        Dim uplFile As UploadedFile = UploadedFile.FromHttpPostedFile(Request.Files(0))

        ' GetFileName drops any client-side folder part. For example, C:\movies\intro.swf gives
        ' intro.swf.
        Dim strFileName As String = System.IO.Path.GetFileName(uplFile.GetName())
        ' A GUID with its hyphens removed gives each upload its own folder, such as
        ' work\<guid>\intro.swf under the temp directory. Two uploads with the same name therefore
        ' do not collide.
        Dim strWorkGuid As String = Guid.NewGuid().ToString().Replace("-", "")
        Dim strTempWorkFolder As String = String.Format("{0}work\{1}\", PathHelper.GetTempDir(False), strWorkGuid)
        Dim strWorkFile As String = strTempWorkFolder & strFileName

        ' The folder must exist before SaveAs writes into it. CreateDirectory also creates missing
        ' parents and does nothing if the folder already exists.
        System.IO.Directory.CreateDirectory(strTempWorkFolder)

        ' True allows overwriting. The script registered next passes the file's URL, the folder
        ' GUID, the content type, the description with quotes stripped, the size in bytes and the
        ' HTML-encoded name, then calls Rebind.
        uplFile.SaveAs(strWorkFile, True)

        ' Handed to the editor as AttachFile does; the file is stored with the page when it is saved.
        Me.Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "insertflashscript",
            String.Format("window.parent.TextEditor_InsertUploadedImageAsLink('{0}', '{1}', '{2}', '{3}', {4}, '', '{5}');Rebind();",
                          PathHelper.ToUrl(strWorkFile),
                          strWorkGuid,
                          uplFile.ContentType,
                          System.Web.HttpUtility.JavaScriptStringEncode(txtDescription.Text.Replace("""", "").Replace("'", "")),
                          uplFile.ContentLength,
                          System.Web.HttpUtility.HtmlEncode(strFileName).Replace("""", "").Replace("'", "")), True)

    End Sub

  End Class
End Namespace
