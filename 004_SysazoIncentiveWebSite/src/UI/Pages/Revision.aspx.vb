Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.Resources

Namespace UI.Pages
''' <summary>
''' Shows a single stored revision of the current content read-only, and offers rollback to it or
''' deletion of it.
''' </summary>
Public Class Revision
    Inherits PageBase

    ''' <summary>
    ''' Parsed from the "revisionid" query string in OnInit. OnInit runs on postbacks too, so the
    ''' click handlers see the same value. It stays 0 when the parameter is missing or not numeric.
    ''' </summary>
    Private m_intRevisionID As Integer

    Protected Overrides Sub OnPreInit(e As System.EventArgs)
        MyBase.OnPreInit(e)
        ValidatePageRequest()

        With CType(Me.Master, MasterPageBase)
            ' Article content is shown under the wiki menu. Every other content type falls under
            ' blog.
            If CurrentContent.Type = Model.ContentType.Article Then
                .SelectedMenu = "wiki"
                .BodyCssClass = "settings wiki"
            Else
                .SelectedMenu = "blog"
                .BodyCssClass = "settings blog"
            End If
            .HelpID = "revision"
        End With
    End Sub

    Protected Overrides Sub OnInit(e As System.EventArgs)
        MyBase.OnInit(e)

        ctlForm.Title = String.Format(Resources.incentive.RevisionTitle, CurrentContent.Title)

        lnkCancel.HRef = String.Format("{0}/info", CurrentContent.Url)

        ' Rollback needs write access and delete needs delete access. A control hidden here is not
        ' rendered, so it cannot trigger its click handler.
        btnRollback.Visible = ContentManager.HasAccess(CurrentContent.ID, AccessMask.Write)
        lnkDelete.Visible = ContentManager.HasAccess(CurrentContent.ID, AccessMask.Delete)

        ' Returning false when the user declines the confirm cancels the postback.
        btnRollback.OnClientClick = "if (!window.confirm('" & Resources.incentive.RollbackVersion & "')) { return false; }"
        ' The doubled braces are String.Format escapes for literal JavaScript braces. {0} receives
        ' the postback call, so the shortcut posts back only after confirmation.
        btnRollback.ShortcutScript = String.Format("if (window.confirm('" & Resources.incentive.RollbackVersion & "')) {{ {0}; }}", Page.ClientScript.GetPostBackEventReference(btnRollback, Nothing))

        lnkDelete.OnClientClick = "if (!window.confirm('" & Resources.incentive.DeleteVersion & "')) { return false; }"
        lnkDelete.ShortcutScript = String.Format("if (window.confirm('" & Resources.incentive.DeleteVersion & "')) {{ {0}; }}", Page.ClientScript.GetPostBackEventReference(lnkDelete, Nothing))

        Int32.TryParse(Request.QueryString("revisionid"), m_intRevisionID)

        ' When no revision matches, the fields keep their markup defaults.
        Dim objRevision As Model.Revision = ContentManager.GetRevision(CurrentContent.ID, m_intRevisionID)

        If objRevision IsNot Nothing Then
            With objRevision
                ' Only the title is HTML-encoded. Summary and body are assigned as stored.
                txtTitle.Text = Server.HtmlEncode(.Title)
                txtSummary.Text = .Summary
                txtBody.Text = .Body

                lblCreatedDate.Text = .Created.ToString()
                ' Builds a profile link from RootUrl + "user/" + creator ID. Only the display name
                ' is encoded.
                lblCreatedby.Text = "<a href=""" & PathHelper.RootUrl & "user/" & .CreatedBy.ToString() & """>" & Server.HtmlEncode(.CreatedName) & "</a>"
                lblChangeDescription.Text = Server.HtmlEncode(.ChangeDescription)

                lblSummary.Visible = Not String.IsNullOrEmpty(.Summary)
                trChangeDescription.Visible = Not String.IsNullOrEmpty(.ChangeDescription)
            End With
        End If
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As System.EventArgs) Handles lnkDelete.Click
        ' Removes the revision, then returns to the content's info page using the cancel link's
        ' address set in OnInit.
        ContentManager.RemoveRevision(CurrentContent.ID, m_intRevisionID)

        Response.Redirect(lnkCancel.HRef)
    End Sub

    Private Sub btnRollback_Click(sender As Object, e As System.EventArgs) Handles btnRollback.Click
        ' Reverts the content to this revision with an empty third argument, then opens the
        ' content itself.
        ContentManager.Revert(CurrentContent.ID, m_intRevisionID, "")

        Response.Redirect(CurrentContent.Url)
    End Sub

End Class
End Namespace
