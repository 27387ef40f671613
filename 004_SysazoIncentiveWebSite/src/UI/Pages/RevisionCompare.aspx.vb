Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.Resources
Imports Sysazo.Incentive.Web.Site.Helper
Imports System.Web.UI.WebControls

Namespace UI.Pages
''' <summary>
''' Shows two revisions side by side. They are picked by position in the list built by GetRevisions,
''' and either one can be reverted to.
''' </summary>
Public Class RevisionCompare
    Inherits PageBase

    ''' <summary>
    ''' Built lazily by GetRevisions and reused for the rest of the request. Order: working copy (if
    ''' any), current content, then the entries of CurrentContent.Revisions.
    ''' </summary>
    Private m_objRevisions As IList(Of Model.Revision)

    Protected Overrides Sub OnPreInit(e As System.EventArgs)
        MyBase.OnPreInit(e)
        ValidatePageRequest()

        With CType(Me.Master, MasterPageBase)
            If CurrentContent.Type = Model.ContentType.Article Then
                .SelectedMenu = "wiki"
                .BodyCssClass = "settings wiki"
            Else
                .SelectedMenu = "blog"
                .BodyCssClass = "settings blog"
            End If
            .HelpID = "revisioncompare"
        End With
    End Sub

    Protected Overrides Sub OnInit(e As System.EventArgs)
        MyBase.OnInit(e)

        ctlForm.Title = String.Format(Resources.incentive.CompareRevisions, CurrentContent.Title)
        ctlForm.Description = String.Format(Resources.incentive.CompareRevisionsHelpText, CurrentContent.Title)
        ' The back link always uses the wiki path built from the slug, whatever the content type.
        btnBack.HRef = String.Format("{0}wiki/{1}/info", PathHelper.RootUrl, CurrentContent.Slug)


        lnkRevertLeft.OnClientClick = "if (!window.confirm('" & Resources.incentive.RollbackVersion & "')) { return false; }"
        lnkRevertRight.OnClientClick = lnkRevertLeft.OnClientClick

        Dim intLeft, intRight As Integer

        ' The query values are list positions, not version numbers, and both must lie in 0 to
        ' Count-1. With a working copy, index 0 is the working copy, 1 the current content and 2
        ' the first stored revision. Without one, index 0 is the current content. GetRevisions
        ' only builds the list on its first call.
        If Int32.TryParse(Request.QueryString("revisionleft"), intLeft) AndAlso Int32.TryParse(Request.QueryString("revisionright"), intRight) _
            AndAlso intLeft >= 0 AndAlso intLeft < GetRevisions().Count AndAlso intRight >= 0 AndAlso intRight < GetRevisions().Count Then
            Dim objLeft As Model.Revision = GetRevisions()(intLeft)
            Dim objRight As Model.Revision = GetRevisions()(intRight)

            If objLeft IsNot Nothing AndAlso objRight IsNot Nothing Then
                With objLeft
                    lblLeftTitle.Text = Server.HtmlEncode(.Title)
                    lblLeftBody.Text = .Body
                    lblLeftSummary.Text = .Summary
                    ' Creation time is converted with PageHelper.GetDateByTimeZone before display.
                    lblLeftCreatedDate.Text = PageHelper.GetDateByTimeZone(.Created).ToString
                    lblLeftCreatedby.Text = "<a href=""" & PathHelper.RootUrl & "user/" & .CreatedBy.ToString() & """>" & Server.HtmlEncode(.CreatedName) & "</a>"
                    lblLeftChangeDescription.Text = Server.HtmlEncode(.ChangeDescription)

                    litLeftInfo.Text = VersionText(.Version)
                    ' The version number travels in CommandArgument to lnkRevert_Command. The link
                    ' is shown only for stored revisions: the current content (0) and the working
                    ' copy (-1) cannot be reverted to.
                    lnkRevertLeft.CommandArgument = .Version.ToString
                    lnkRevertLeft.Visible = .Version > 0
                    fbiLeftSummary.Visible = Not String.IsNullOrEmpty(.Summary)
                    trLeftCD.Visible = Not String.IsNullOrEmpty(.ChangeDescription)
                End With

                With objRight
                    lblRightTitle.Text = Server.HtmlEncode(.Title)
                    lblRightBody.Text = .Body
                    lblRightSummary.Text = .Summary
                    lblRightCreatedDate.Text = PageHelper.GetDateByTimeZone(.Created).ToString
                    lblRightCreatedby.Text = "<a href=""" & PathHelper.RootUrl & "user/" & .CreatedBy.ToString() & """>" & Server.HtmlEncode(.CreatedName) & "</a>"
                    lblRightChangeDescription.Text = Server.HtmlEncode(.ChangeDescription)

                    litRightInfo.Text = VersionText(.Version)
                    lnkRevertRight.CommandArgument = .Version.ToString
                    lnkRevertRight.Visible = .Version > 0
                    fbiRightSummary.Visible = Not String.IsNullOrEmpty(.Summary)
                    trRightCD.Visible = Not String.IsNullOrEmpty(.ChangeDescription)
                End With
            End If
        End If

        ' The access check can only hide a link that is already visible, never reveal one.
        If lnkRevertLeft.Visible Then
            lnkRevertLeft.Visible = ContentManager.HasAccess(CurrentContent.ID, AccessMask.Write)
        End If

        If lnkRevertRight.Visible Then
            lnkRevertRight.Visible = ContentManager.HasAccess(CurrentContent.ID, AccessMask.Write)
        End If

    End Sub

    ''' <summary>
    ''' Maps -1 to the working-copy label and 0 to the current-revision label. Any other value
    ''' becomes the Revision label plus the number, e.g. 3 gives the label followed by " 3".
    ''' </summary>
    Private Function VersionText(ByVal version As Integer) As String
        Dim text As String = ""

        If version.Equals(-1) Then
            text = Resources.incentive.WorkingCopy
        ElseIf version.Equals(0) Then
            text = Resources.incentive.CurrentRevision
        Else
            text = String.Format("{0} {1}", Resources.incentive.Revision, version)
        End If

        Return text
    End Function

    Private Function GetRevisions() As IList(Of Model.Revision)
        If Me.m_objRevisions Is Nothing Then
            Dim intRevCount As Integer
            Dim objCurrentRevision As Model.Revision
            Dim objWorkingCopy As Helper.WorkingCopyItem = Nothing
            Dim objWCHelper As Helper.WorkingCopyHelper

            Me.m_objRevisions = CurrentContent.Revisions

            ' The stored-revision count is taken before anything is inserted, for the check
            ' further down.
            intRevCount = m_objRevisions.Count

            ' A synthetic version-0 entry is built from the content's live fields, with Modified
            ' used as its creation time. Summary is left unset.
            objCurrentRevision = New Model.Revision

            With objCurrentRevision
                .Body = CurrentContent.Body
                .Title = CurrentContent.Title
                .Version = 0
                .Created = CurrentContent.Modified
                .CreatedBy = CurrentContent.ModifiedBy
                .CreatedName = CurrentContent.ModifiedName
            End With

            ' Insert is called on the list obtained from CurrentContent.Revisions.
            Me.m_objRevisions.Insert(0, objCurrentRevision)

            ' ID -1 is treated here as no signed-in user, so no working copy is looked up.
            If Not UserManager.CurrentUser.ID.Equals(-1) Then
                objWCHelper = New Helper.WorkingCopyHelper(Me.CurrentContent, UserManager.CurrentUser)
                objWorkingCopy = objWCHelper.Get()

                If objWorkingCopy IsNot Nothing Then
                    objCurrentRevision = New Model.Revision

                    With objCurrentRevision
                        .Summary = objWorkingCopy.Description
                        .Body = objWorkingCopy.Body
                        .Created = objWorkingCopy.CreatedDate
                        .CreatedBy = UserManager.CurrentUser.ID
                        .CreatedName = UserManager.CurrentUser.Name
                        ' The marker -1 is what VersionText and the revert-link rule use to
                        ' recognise the working copy.
                        .Version = -1
                        .Title = objWorkingCopy.Name
                    End With

                    Me.m_objRevisions.Insert(0, objCurrentRevision)
                    Me.lnkRevertLeft.Visible = False
                End If
            End If

            ' With no stored revisions and no working copy, the same current-content object is
            ' inserted again. The list then has two entries, indexes 0 and 1, so a compare of 0
            ' with 1 passes the range check.
            If intRevCount = 0 AndAlso objWorkingCopy Is Nothing Then
                Me.m_objRevisions.Insert(0, objCurrentRevision)
            End If

            Return Me.m_objRevisions
        Else
            Return Me.m_objRevisions
        End If
    End Function

    Protected Sub lnkRevert_Command(sender As Object, e As CommandEventArgs)
        Dim intVersion As Integer

        ' Does nothing when the argument is not an integer.
        If Int32.TryParse(e.CommandArgument.ToString(), intVersion) Then

            ' Passes the version number, not the list position, then opens the content.
            ContentManager.Revert(CurrentContent.ID, intVersion, "")

            Response.Redirect(CurrentContent.Url)
        End If
    End Sub

End Class
End Namespace
