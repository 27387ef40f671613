Imports System.Text
Imports System.Web.UI
Imports System.Xml

Imports Sysazo.Incentive.Collections
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.Helper
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.Site.UI.MasterPages
Imports Sysazo.Incentive.Web.UI.Managers

Namespace UI.Pages
''' <summary>
''' Editor for articles and blog posts. It handles both adding, where CurrentContent is the parent
''' that AddPage uses as ParentID, and editing, where CurrentContent is the item itself. It also
''' manages the current user's working copy, meaning unsaved edits stored apart from the content,
''' and detects conflicting saves through the revision count kept in view state.
''' </summary>
Public Class EditPage
    Inherits PageBase

#Region "Private Members"
    ''' <summary>
    ''' Set to an empty string for any non-article content and to "wiki" when there is no current
    ''' content.
    ''' </summary>
    Private m_strType As String
    ''' <summary>
    ''' Read once per request in OnInit from general.forcechangedescription. When True,
    ''' GetButtonScript always routes edit saves through the change-description popup, and
    ''' UpdatePage refuses to save with an empty change description.
    ''' </summary>
    Private m_blnForceChangeDescription As Boolean
    ''' <summary>
    ''' Chosen in OnPreInit: Article when the current content is an article, and Post for every
    ''' other type. AddPage and UpdatePage use it to pick the missing-title message, and AddPage
    ''' also uses it to pick the class of the new item.
    ''' </summary>
    Private m_enumCurrentType As ContentType
#End Region

#Region "Properties"
    ''' <summary>
    ''' Revision count of the content when the form was first served, kept in view state across
    ''' postbacks and 0 when absent. UpdatePage compares it with the live count to detect a save
    ''' made by someone else in between, and resets it to 0 after a successful save.
    ''' </summary>
    Private Property CurrentVersion() As Integer
        Get
            Return ViewStateHelper.GetInteger(Me.ViewState, "CurrentVersion", 0)
        End Get
        Set(ByVal value As Integer)
            Me.ViewState.Item("CurrentVersion") = value
        End Set
    End Property
#End Region

#Region "Overrides"
    ''' <summary>
    ''' Master page properties such as menu, body CSS class and help ID are set here, before the
    ''' master page is initialised. Articles hide the publish-date link and the save-and-publish
    ''' button and show the plain save button; other types keep the markup defaults for those
    ''' controls.
    ''' </summary>
    Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
        MyBase.OnPreInit(e)

        If CurrentContent.Type = Model.ContentType.Article Then
            With DirectCast(Me.Master, MasterPages.site)
                .SelectedMenu = "wiki"
                ' Hidden content gets the "settings wikihidden" class for articles and posts
                ' alike, so only visible items differ by menu style.
                If CurrentContent.VisibilityState.Equals(Visibility.Visible) Then
                    .BodyCssClass = "settings wiki"
                Else
                    .BodyCssClass = "settings wikihidden"
                End If
                .HelpID = "editpage"
            End With
            m_enumCurrentType = Model.ContentType.Article
            lnkPublishDate.Visible = False
            btnSaveAndPublish.Visible = False
            btnSaveArticle.Visible = True
        Else
            With DirectCast(Me.Master, MasterPages.site)
                .SelectedMenu = "post"
                If CurrentContent.VisibilityState.Equals(Visibility.Visible) Then
                    .BodyCssClass = "settings post"
                Else
                    .BodyCssClass = "settings wikihidden"
                End If
                .HelpID = "editpage"
            End With
            m_enumCurrentType = Model.ContentType.Post
            m_strType = ""
        End If

        CheckPageAccess()

        If CurrentContent Is Nothing Then
            CheckPolicy("createwiki")
            m_strType = "wiki"
        End If
    End Sub

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)

        Dim ctlCustomPage As CustomPageBase
        Dim objPage As Content = Nothing
        Dim objWorkingCopy As WorkingCopyItem = Nothing

        ' Both links only open client-side popups; the trailing return false stops them from
        ' posting back.
        lnkSummary.OnClientClick = "Global_ShowPopup('divSummary', null, 'divBackgroundDimmer');return false;"
        lnkPublishDate.OnClientClick = "Global_ShowPopup('divPublishDate', null, 'divBackgroundDimmer');return false;"

        m_blnForceChangeDescription = SettingsManager.Get("general.forcechangedescription", "0") = "1"

        ' The custom page control is the template-specific editor. It is handed the page's own
        ' input controls so it can read and write title, summary, tags, dates, change description
        ' and the minor-change flag itself.
        ctlCustomPage = GetCustomPage(ctlCustomPageContainer.CustomPageControl)
        With ctlCustomPage
            .Title = txtName
            .Description = txtSummary
            .Tags = txtTags
            .FromDatePicker = ctlPublishDate
            .ToDatePicker = ctlExpireDate
            .ChangeDescription = txtChangeDescription
            .NoNotification = chkMinorChange
        End With

        If UserManager.CurrentUser.ID = -1 Then
            lnkSaveWorkingCopy.Visible = False
        End If

        With lnkCancel
            ' Sets the client flag that the leave confirmation registered in OnLoad checks, so
            ' cancelling navigates away without the prompt.
            .Attributes.Add("onclick", "Global_IsDirtyOverride = true;")
            If Not CurrentContent Is Nothing Then
                .HRef = CurrentContent.Url
            Else
                .HRef = PathHelper.RootUrl & "pages/wikistart.aspx"
            End If
        End With

        If Action = "edit" Then
            ' Both compare buttons share one URL, built from the root URL and the content's slug.
            btnCompare.HRef = String.Format("{0}wiki/{1}/info", PathHelper.RootUrl, CurrentContent.Slug)
            btnCompare2.HRef = btnCompare.HRef

            ctlTimer.Enabled = True
            Page.ClientScript.RegisterHiddenField("hdnTimerClientID", ctlTimer.ClientID)
        Else
            ctlTimer.Enabled = False
        End If
        ctlTimer.Enabled = False

        ' Field values are filled only on the first request; on postbacks the controls keep what
        ' the user typed.
        If Page.IsPostBack = False Then
            If Action = "edit" Then
                ' Enter is swallowed in the change-description box so it cannot submit the form
                ' from inside the popup.
                txtChangeDescription.Attributes.Item("onkeydown") = "if(event.keyCode==13) { return false; }"

                ' The summary link is shown when the setting is on or when the page already has a
                ' summary, so an existing summary stays editable.
                If SettingsManager.Get("general.showdescription", "0") = "1" OrElse Not String.IsNullOrEmpty(CurrentContent.Summary) Then
                    lnkSummary.Visible = True
                End If

                ' Edit mode passes False, so the generated click script opens the
                ' change-description popup before posting back.
                btnSaveArticle.Attributes.Item("onclick") = GetButtonScript(btnSaveArticle, False)
                btnSaveAndPublish.Attributes.Item("onclick") = GetButtonScript(btnSaveAndPublish, False)
                ' The keyboard shortcut clears the dirty flag and posts back as the
                ' save-and-publish button directly, without going through the onclick script.
                btnSaveAndPublish.ShortcutScript = String.Format("Global_IsDirty=false;{0}", Page.ClientScript.GetPostBackEventReference(btnSaveAndPublish, Nothing))

                ' Creating a new draft only applies when adding, so the link is hidden in edit
                ' mode.
                lnkSaveNewWorkingCopy.Visible = False

                If Not CurrentContent Is Nothing Then
                    ' A stored working copy of this content for the current user takes priority
                    ' over the saved version as the editor's starting content.
                    Dim objWorkingCopyHelper As WorkingCopyHelper = New WorkingCopyHelper(CurrentContent, UserManager.CurrentUser)
                    objWorkingCopy = objWorkingCopyHelper.Get()
                End If

                If Not objWorkingCopy Is Nothing Then
                    ' Drafts created by AddPage carry the ishiddendraft attribute and already have
                    ' a working copy, so the restore prompt appears only for other working copies.
                    If CurrentContent.Attributes.ContainsKey("ishiddendraft") = False Then
                        Page.ClientScript.RegisterStartupScript(Me.GetType, "workingcopy", String.Format("Global_ShowPopup('{0}', null, 'divBackgroundDimmer');", ctlWorkingCopy.ClientID), True)
                    End If

                    With objWorkingCopy
                        txtName.Text = .Name
                        txtSummary.Text = .Description
                        divStatus.InnerHtml = String.Format(Resources.incentive.WorkingCopyCreated, PageHelper.GetDateLine(.CreatedDate))
                    End With

                    With GetCustomPage(ctlCustomPageContainer.CustomPageControl)
                        .ContentPage = CurrentContent
                        ' The body goes through ParseBody so that Flash embeds are unwrapped from
                        ' their object elements before the editor loads it with GetContent.
                        .TextContent = ParseBody(objWorkingCopy.Body)
                        .GetContent()
                    End With
                Else
                    With CurrentContent
                        txtName.Text = .Title
                        txtSummary.Text = .Summary

                        ' Dates are copied only when set, which leaves the date pickers at their
                        ' defaults otherwise.
                        If .VisibleFrom.HasValue Then
                            ctlPublishDate.SelectedDate = .VisibleFrom.Value
                        End If
                        If .VisibleTo.HasValue Then
                            ctlExpireDate.SelectedDate = .VisibleTo.Value
                        End If

                        If .Visible = False Then
                            divStatus.InnerHtml = Resources.incentive.PageIsHidden
                        End If
                    End With

                    With ctlCustomPage
                        .ContentPage = CurrentContent
                        .TextContent = ParseBody(CurrentContent.Body)
                        .GetContent()
                    End With
                End If

                ' Stored tags are shown as one comma-separated string; PageHelper.GetTags splits
                ' that text again on save.
                txtTags.Text = String.Join(", ", CurrentContent.Tags.ToArray)
            Else
                ' In add mode a name in the query string prefills the title, and AddPage derives
                ' the new slug from the same value.
                If Not String.IsNullOrEmpty(Request.QueryString.Item("name")) Then
                    txtName.Text = Request.QueryString.Item("name")
                End If

                If SettingsManager.Get("general.showdescription", "0") = "1" Then
                    lnkSummary.Visible = True
                End If

                ' Add mode passes True, so the click script skips the change-description popup and
                ' posts straight back.
                btnSaveArticle.Attributes.Item("onclick") = GetButtonScript(btnSaveArticle, True)
                btnSaveAndPublish.Attributes.Item("onclick") = GetButtonScript(btnSaveAndPublish, True)
                btnSaveAndPublish.ShortcutScript = String.Format("Global_IsDirty=false;{0}", Page.ClientScript.GetPostBackEventReference(btnSaveAndPublish, Nothing))

                ' Content that does not exist yet cannot have a working copy.
                lnkSaveWorkingCopy.Visible = False
            End If
        End If

        ' Tag cloud source: the top article for articles, the blog itself for a blog, or the
        ' parent blog for an item under a blog. In any other case objPage stays Nothing and no tag
        ' cloud is loaded.
        If CurrentContent.Type = Model.ContentType.Article Then
            objPage = GetTopArticle()
            ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.WikiCentral, Resources.incentive.Article)
        ElseIf CurrentContent.Type = Model.ContentType.Blog Then
            wm.WatermarkText = Resources.incentive.EnterTitlePost
            objPage = CurrentContent
            ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.WikiCentral, Resources.incentive.Post)
        ElseIf Not CurrentContent.Parent Is Nothing AndAlso CurrentContent.Parent.Type = Model.ContentType.Blog Then
            wm.WatermarkText = Resources.incentive.EnterTitlePost
            ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.WikiCentral, Resources.incentive.Post)
            objPage = CurrentContent.Parent
        End If

        ' The breadcrumb is titled as a blog when the blog at the top has no parent, whether that
        ' blog is the current item or the parent of the current post.
        If (CurrentContent.Type = Model.ContentType.Blog AndAlso CurrentContent.Parent Is Nothing) OrElse (CurrentContent.Type = Model.ContentType.Post AndAlso CurrentContent.Parent.Parent Is Nothing) Then
            ctlBreadCrumb.Title = String.Concat(Resources.incentive.Blog, ":")
        End If

        If Not objPage Is Nothing Then
            ' The {0} placeholder is left unformatted here for the tag cloud control.
            ctrlTagCloud.OnClientClick = "TextEditor_AddTagInternal('{0}', false);"
            ctrlTagCloud.LoadTags(TagManager.GetTagCloud(objPage.ID, 100, TagSortOrder.Name))
        End If

        ' A non-breaking space keeps the status element non-empty when there is no message to
        ' show.
        If String.IsNullOrEmpty(divStatus.InnerHtml) Then
            divStatus.InnerHtml = "&nbsp;"
        End If

        ' Client scripts find the tag text box through this hidden field.
        Page.ClientScript.RegisterHiddenField("hdnCurrentTagTextBoxID", wmTags.ClientID)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' The revision count is captured only on the first request, so every later postback
        ' compares against the version the user started editing from.
        If Page.IsPostBack = False Then
            If Not CurrentContent Is Nothing Then
                Me.CurrentVersion = CurrentContent.Revisions.Count
            End If

            ' The guard prevents registering the beforeunload hook twice.
            If Me.Page.ClientScript.IsClientScriptBlockRegistered("confirmleave") = False Then
                Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "confirmleave", "window.onbeforeunload=Global_ConfirmLeave;", True)
            End If
            ' The resource text holds line breaks as a literal backslash-n; they are turned into
            ' real newlines for the browser's leave prompt.
            Page.ClientScript.RegisterHiddenField("hdnOnLeaveMessage", Resources.incentive.PageIsChanged.Replace("\n", Environment.NewLine))
        End If
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' The editor is either placed directly or wrapped in an UpdatePanel. In the wrapped case it
    ''' must be the first control in the panel's template container, otherwise the cast throws.
    ''' </summary>
    Private Function GetCustomPage(ByVal objControl As System.Web.UI.Control) As CustomPageBase
        If TypeOf (objControl) Is CustomPageBase Then
            Return DirectCast(objControl, CustomPageBase)
        Else
            Return DirectCast(DirectCast(objControl, UpdatePanel).ContentTemplateContainer.Controls(0), CustomPageBase)
        End If
    End Function

    ''' <summary>
    ''' Builds the onclick JavaScript for a save button. In edit mode without forced descriptions
    ''' the result is "if (!event.shiftKey) {…popup…return false;}" followed by the dirty-flag and
    ''' progress statements, so a plain click opens the popup while a shift-click posts back at
    ''' once. When descriptions are forced, the return false is unconditional, so the click always
    ''' stops at the popup.
    ''' </summary>
    Private Function GetButtonScript(ByVal objButton As System.Web.UI.Control, ByVal blnCreate As Boolean) As String
        Dim objScript As New StringBuilder

        If SettingsManager.Get("general.forcetags", "0") = "1" Then
            ' Doubled braces are literal braces in AppendFormat. The tag box counts as empty when
            ' it is blank or still shows its watermark text.
            objScript.AppendFormat("var tags = document.getElementById('{0}'); if (tags.value == '' || tags.value == '{2}') {{ alert('{1}'); return false; }} ", txtTags.ClientID, Resources.incentive.ForceTags, wmTags.WatermarkText)
        End If

        If blnCreate = False Then
            If Not m_blnForceChangeDescription Then
                objScript.Append("if (!event.shiftKey) {")
            End If

            ' document.all singles out older Internet Explorer, which gets a function assigned as
            ' the handler. Other browsers get the same code as an onclick attribute string, which
            ' is why single quotes in the postback reference are escaped.
            objScript.Append("if(document.all) {")
            ' The popup's save anchor is rewired to post back as the clicked button, so the
            ' matching server click handler runs after the description has been entered.
            objScript.AppendFormat("document.getElementById('{0}').onclick = function() {{Global_IsDirty=false;{1};}}", anchorSave.ClientID, Page.ClientScript.GetPostBackEventReference(objButton, ""))
            objScript.Append("} else {")
            objScript.AppendFormat("document.getElementById('{0}').setAttribute('onclick', 'Global_IsDirty=false;{1};');", anchorSave.ClientID, Page.ClientScript.GetPostBackEventReference(objButton, "").Replace("'", "\'"))
            objScript.Append("}")

            objScript.Append("Global_ShowPopup('divChangeDescription', null, 'divBackgroundDimmer');")
            objScript.Append("return false;")
            If Not m_blnForceChangeDescription Then
                objScript.Append("}" & vbCrLf)
            End If
        End If

        ' These statements run directly in add mode, and after a shift-click in edit mode. They
        ' clear the dirty flags so the leave prompt stays silent, then show the progress indicator
        ' while the postback is under way.
        objScript.Append("Global_IsDirtyOverride=true;")
        objScript.Append("Global_IsDirty=false;")
        objScript.Append("document.getElementById('divProgress').style.display = '';")

        Return objScript.ToString()
    End Function
#End Region

#Region "Eventhandlers"
    Private Sub btnSaveArticle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveArticle.Click
        ' Plain save: updates without touching visibility, or in add mode creates a visible item.
        SaveAndPublish(False, False)
    End Sub

    Private Sub btnSaveAndPublish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveAndPublish.Click
        SaveAndPublish(True, False)
    End Sub

    Private Sub btnSaveNewWorkingCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSaveNewWorkingCopy.Click
        ' Creates a hidden draft in add mode; the link is hidden when editing.
        SaveAndPublish(True, True)
    End Sub

    ''' <summary>
    ''' Discards the user's working copy and reopens the editor by redirect, so OnInit fills the
    ''' fields from the saved content again.
    ''' </summary>
    Private Sub btnRestoreLatest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRestoreLatest.Click
        Dim objHelper As WorkingCopyHelper = Nothing

        objHelper = New WorkingCopyHelper(CurrentContent, UserManager.CurrentUser)
        If (objHelper Is Nothing) = False Then
            objHelper.Remove()
        End If

        Response.Redirect(PathHelper.RootUrl & "pages/editpage.aspx?id=" & CurrentContent.Slug & "&action=edit")
    End Sub

    Private Sub btnOverwriteOriginal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOverwriteOriginal.Click
        ' Saves over the stored content: blnForceSave skips the working-copy and version conflict
        ' checks in UpdatePage, and visibility is left unchanged.
        UpdatePage(False, True, True, False)
    End Sub

    Private Sub btnSaveWorkingCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSaveWorkingCopy.Click
        ' Stores the editor state as the user's working copy without changing the content, then
        ' clears the client dirty flag.
        UpdatePage(True, True, False, False)
        ExecuteScript("Global_IsDirty = false;", True)
    End Sub

    Private Sub SaveAndPublish(ByVal blnUpdateVisibility As Boolean, ByVal blnIsNewDraft As Boolean)
        ' Watermark text left in the tag box is cleared so it is not saved as a tag.
        If txtTags.Text = wmTags.WatermarkText Then
            txtTags.Text = ""
        End If
        ' With forcetags on, zero parsed tags blocks the save. Otherwise add mode creates the
        ' item, and edit mode updates it with blnVisible True, applied only when
        ' blnUpdateVisibility is set.
        If SettingsManager.Get("general.forcetags", "0") = "1" AndAlso Global.Sysazo.Incentive.Web.Site.Helper.PageHelper.GetTags(txtTags.Text).Count = 0 Then
            DisplayMessage(Resources.incentive.ForceTags)
        ElseIf Action = "add" Then
            AddPage(True, blnIsNewDraft)
        Else
            UpdatePage(False, False, True, blnUpdateVisibility)
        End If
    End Sub

    Private Sub AddPage(ByVal blnVisible As Boolean, ByVal blnIsNewDraft As Boolean)
        Dim objPage As Content = Nothing
        Dim objAcl As New List(Of AccessControlEntry)
        Dim objWorkingCopyHelper As WorkingCopyHelper
        Dim objWorkingCopy As WorkingCopyItem
        Dim strMessage As String = ""
        Dim arrTags As List(Of String) = Global.Sysazo.Incentive.Web.Site.Helper.PageHelper.GetTags(txtTags.Text)

        ' The editor gets Nothing as its content page because the item does not exist yet.
        GetCustomPage(ctlCustomPageContainer.CustomPageControl).ContentPage = objPage
        Try
            ' SetContent validates and collects the editor input. A False result or an exception
            ' ends the save and hides the progress indicator that the click script had shown.
            If GetCustomPage(ctlCustomPageContainer.CustomPageControl).SetContent(strMessage) = False Then
                DisplayMessage(strMessage)
                Page.ClientScript.RegisterStartupScript(Me.GetType, "hideprogressbar", "document.getElementById('divProgress').style.display = 'none';", True)
                Return
            End If
        Catch objException As Exception
            DisplayMessage(String.Format(Resources.incentive.TextNotValid, objException.Message))
            Page.ClientScript.RegisterStartupScript(Me.GetType, "hideprogressbar", "document.getElementById('divProgress').style.display = 'none';", True)
            Return
        End Try

        ' A title equal to the watermark text counts as missing.
        If String.IsNullOrEmpty(txtName.Text) OrElse txtName.Text.Equals(wm.WatermarkText) Then
            If m_enumCurrentType = Model.ContentType.Post Then
                DisplayMessage(Resources.incentive.EnterATitleForTheBlogPosting)
            Else
                DisplayMessage(Resources.incentive.EnterATitleForTheArticle)
            End If
        ElseIf VerifyTags(arrTags) = False Then
            Return
        Else
            If m_enumCurrentType = Model.ContentType.Post Then
                objPage = New Post
                With objPage
                    .ParentID = CurrentContent.ID
                    .AllowedChildren = Model.ContentType.Comment Or Model.ContentType.Comment

                    ' Posts get an access list derived from the parent's by GetAclForPost, so the
                    ' author keeps write access.
                    .AccessControlList = GetAclForPost(CurrentContent)
                End With
            Else
                objPage = New Article
                With objPage
                    .ParentID = CurrentContent.ID
                    .AllowedChildren = Nothing
                    .AllowedTemplates = Nothing
                End With
            End If

            With objPage
                .Title = txtName.Text
                .Summary = txtSummary.Text
                ' New drafts are always hidden; otherwise blnVisible decides, which SaveAndPublish
                ' always passes as True.
                .Visible = CBool(IIf(blnIsNewDraft, False, blnVisible))

                .VisibleFrom = ctlPublishDate.SelectedDate
                .VisibleTo = ctlExpireDate.SelectedDate

                .Tags = arrTags
                .Template = ctlCustomPageContainer.Template
                .Body = GetCustomPage(ctlCustomPageContainer.CustomPageControl).TextContent
                .Attributes = GetCustomPage(ctlCustomPageContainer.CustomPageControl).AttributesContent
                If Not String.IsNullOrEmpty(Request.QueryString.Item("name")) Then
                    .Slug = ContentManager.GetSlug(Request.QueryString.Item("name"), True)
                End If
            End With

            ' Insert is relied on to assign objPage.ID. The item is then read back so later steps
            ' work on the stored Body, Slug, Url and Revisions.
            ContentManager.Insert(objPage, chkMinorChange.Checked = False)
            objPage = ContentManager.Get(objPage.ID)


            Try
                ' If image sources cannot be updated, the just-inserted item is removed again, so
                ' a failed add leaves no content behind.
                PageHelper.UpdateImageSource(objPage, objPage.Body, True)
            Catch objException As Exception
                If Not objPage Is Nothing Then
                    ContentManager.Remove(objPage.ID, False)
                End If

                DisplayMessage(Resources.incentive.CouldNotAttachFile)
                Page.ClientScript.RegisterStartupScript(Me.GetType, "hideprogressbar", "document.getElementById('divProgress').style.display = 'none';", True)
                Exit Sub
            End Try

            LinkBackManager.SendLinkBacks(objPage)

            ' The editor's AfterUpdate hook runs only after the item is stored and link-backs are
            ' sent.
            GetCustomPage(ctlCustomPageContainer.CustomPageControl).AfterUpdate(objPage)

            ' A new draft is marked with ishiddendraft, holding the creation time, and gets a
            ' working copy at the current revision count before the editor reopens on the new
            ' slug. OnInit then skips the restore prompt because of that attribute.
            If blnIsNewDraft Then
                objPage.Attributes.Add("ishiddendraft", DateTime.Now.ToString)
                ContentManager.SetAttributes(objPage)

                objWorkingCopyHelper = New WorkingCopyHelper(objPage, UserManager.CurrentUser)
                objWorkingCopy = New WorkingCopyItem(txtName.Text, txtSummary.Text, GetCustomPage(ctlCustomPageContainer.CustomPageControl).TextContent, objPage.Revisions.Count.ToString())
                objWorkingCopyHelper.Save(objWorkingCopy, True)
                Response.Redirect(String.Format("{0}pages/editpage.aspx?id={1}&action=edit", PathHelper.RootUrl(), objPage.Slug))
            Else
                Response.Redirect(objPage.Url)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Callers: publish or save uses (False, False, True, visibility flag), overwrite uses (False,
    ''' True, True, False), save working copy uses (True, True, False, False) and the timer uses
    ''' (True, False, False, False). Only the non-working-copy path writes the content and
    ''' redirects.
    ''' </summary>
    Private Sub UpdatePage(ByVal blnWorkingCopy As Boolean, ByVal blnForceSave As Boolean, ByVal blnVisible As Boolean, ByVal blnUpdateVisibility As Boolean)
        Dim objWorkingCopyHelper As WorkingCopyHelper
        Dim objWorkingCopy As WorkingCopyItem
        Dim arrTags As List(Of String) = Global.Sysazo.Incentive.Web.Site.Helper.PageHelper.GetTags(txtTags.Text)
        ' The visibility state before the edit, compared after Update to decide whether
        ' SetVisibility is needed.
        Dim objVisibilityCurrent As Visibility = CurrentContent.VisibilityState
        Dim strMessage As String = ""

        If String.IsNullOrEmpty(txtName.Text) OrElse txtName.Text.Equals(wm.WatermarkText) Then
            If m_enumCurrentType = Model.ContentType.Post Then
                DisplayMessage(Resources.incentive.EnterATitleForTheBlogPosting)
            Else
                DisplayMessage(Resources.incentive.EnterATitleForTheArticle)
            End If
            Return
        End If

        If Not VerifyTags(arrTags) Then
            Return
        End If

        objWorkingCopyHelper = New WorkingCopyHelper(CurrentContent, UserManager.CurrentUser)

        GetCustomPage(ctlCustomPageContainer.CustomPageControl).ContentPage = CurrentContent

        Try
            If GetCustomPage(ctlCustomPageContainer.CustomPageControl).SetContent(strMessage) = False Then
                DisplayMessage(strMessage)
                Page.ClientScript.RegisterStartupScript(Me.GetType, "hideprogressbar", "document.getElementById('divProgress').style.display = 'none';", True)
                Exit Sub
            End If
        Catch objException As Exception
            DisplayMessage(String.Format(Resources.incentive.TextNotValid, objException.Message))
            Page.ClientScript.RegisterStartupScript(Me.GetType, "hideprogressbar", "document.getElementById('divProgress').style.display = 'none';", True)
            Exit Sub
        End Try

        ' With forced descriptions, an empty change description stops both working-copy saves and
        ' content saves.
        If m_blnForceChangeDescription AndAlso txtChangeDescription.Text = "" Then
            DisplayMessage(Resources.incentive.ForceChangeDescription)
            Page.ClientScript.RegisterStartupScript(Me.GetType, "hideprogressbar", "document.getElementById('divProgress').style.display = 'none';", True)
            Exit Sub
        Else

            If blnWorkingCopy Then
                objWorkingCopy = New WorkingCopyItem(txtName.Text, txtSummary.Text, GetCustomPage(ctlCustomPageContainer.CustomPageControl).TextContent, CurrentContent.Revisions.Count.ToString())
                ' The status line is updated only when the helper returns a working copy.
                objWorkingCopy = objWorkingCopyHelper.Save(objWorkingCopy, blnForceSave)

                If Not objWorkingCopy Is Nothing Then
                    divStatus.InnerHtml = String.Format(Resources.incentive.WorkingCopyCreated, PageHelper.GetDateLine(objWorkingCopy.CreatedDate))
                End If
            Else
                If blnForceSave = False Then
                    objWorkingCopy = objWorkingCopyHelper.Get()

                    If Not objWorkingCopy Is Nothing Then
                        ' A working copy based on a different revision than the stored content
                        ' triggers the conflict popup instead of a save. For example, a copy saved
                        ' at version "4" against 5 revisions shows the popup.
                        If CInt(objWorkingCopy.Version) <> CurrentContent.Revisions.Count Then
                            Page.ClientScript.RegisterStartupScript(Me.GetType, "workingcopysave", String.Format("Global_ShowPopup('{0}', null, 'divBackgroundDimmer');", ctlWorkingCopySave.ClientID), True)
                            Exit Sub
                        End If
                    End If

                    ' Another save happened after this form was opened, for example CurrentVersion
                    ' 5 with 6 revisions now. The user's edits are kept as a working copy tagged
                    ' with their starting version, and the conflict popup is shown; the overwrite
                    ' button then saves with blnForceSave.
                    If CurrentVersion <> CurrentContent.Revisions.Count Then
                        objWorkingCopy = New WorkingCopyItem(txtName.Text, txtSummary.Text, GetCustomPage(ctlCustomPageContainer.CustomPageControl).TextContent, CurrentVersion.ToString())
                        objWorkingCopy = objWorkingCopyHelper.Save(objWorkingCopy, True)

                        Page.ClientScript.RegisterStartupScript(Me.GetType, "workingcopysave", String.Format("Global_ShowPopup('{0}', null, 'divBackgroundDimmer');", ctlWorkingCopySave.ClientID), True)
                        Exit Sub
                    End If
                End If

                With CurrentContent
                    .Title = txtName.Text
                    .Summary = txtSummary.Text

                    ' Visibility and dates change only for save-and-publish; other saves keep the
                    ' stored values.
                    If blnUpdateVisibility Then
                        .Visible = blnVisible
                        .VisibleFrom = ctlPublishDate.SelectedDate
                        .VisibleTo = ctlExpireDate.SelectedDate
                    End If
                    .Body = GetCustomPage(ctlCustomPageContainer.CustomPageControl).TextContent
                    .Attributes = GetCustomPage(ctlCustomPageContainer.CustomPageControl).AttributesContent
                    .Tags = arrTags
                End With

                Try
                    PageHelper.UpdateImageSource(CurrentContent, GetCustomPage(ctlCustomPageContainer.CustomPageControl).TextContent, False)
                Catch objException As Exception
                    Page.ClientScript.RegisterStartupScript(Me.GetType, "hideprogressbar", "document.getElementById('divProgress').style.display = 'none';", True)
                    DisplayMessage(Resources.incentive.CouldNotAttachFile)
                    Exit Sub
                End Try

                ' The working copy is dropped and the version snapshot reset before the content
                ' itself is written.
                objWorkingCopyHelper.Remove()
                CurrentVersion = 0

                ' Saving a hidden draft publishes it: articles become visible, and the marker is
                ' removed for every type.
                If CurrentContent.Attributes.ContainsKey("ishiddendraft") Then
                    If CurrentContent.Type = Model.ContentType.Article Then
                        CurrentContent.Visible = True
                    End If
                    CurrentContent.Attributes.Remove("ishiddendraft")
                End If

                ' Notifications are requested unless the minor-change box is checked.
                ContentManager.Update(CurrentContent, chkMinorChange.Checked = False, txtChangeDescription.Text)

                If blnUpdateVisibility Then
                    ' SetVisibility runs only when the visibility state actually changed.
                    If objVisibilityCurrent <> CurrentContent.VisibilityState Then
                        ContentManager.SetVisibility(CurrentContent)
                    End If
                End If

                LinkBackManager.SendLinkBacks(CurrentContent)
                GetCustomPage(ctlCustomPageContainer.CustomPageControl).AfterUpdate(CurrentContent)

                ' The True argument ends the response, so nothing after the redirect runs.
                Response.Redirect(CurrentContent.Url, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' When the user lacks full access to the parent, the user's entries in the parent's list are
    ''' set to Write, or a Write entry for the user is added if none exists. With full access the
    ''' parent's list is returned unchanged. In both cases the returned list is the parent's
    ''' AccessControlList object itself.
    ''' </summary>
    Private Function GetAclForPost(ByVal ParentPage As Content) As IList(Of AccessControlEntry)
        Dim objAcl As IList(Of AccessControlEntry) = ParentPage.AccessControlList
        Dim blnHasAccess As Boolean = False

        If ContentManager.HasAccess(ParentPage.ID, AccessMask.All) = False Then
            For Each objEntry As AccessControlEntry In objAcl
                If Not objEntry.UserID Is Nothing Then
                    If objEntry.UserID.Equals(UserManager.CurrentUser.ID) Then
                        objEntry.AccessMask = AccessMask.Write
                        blnHasAccess = True
                    End If
                End If
            Next

            If blnHasAccess = False Then
                objAcl.Add(New AccessControlEntry(UserManager.CurrentUser.ID, Nothing, AccessMask.Write))
            End If
        End If

        Return objAcl
    End Function

    ''' <summary>
    ''' Stops at the first invalid tag with a message; an empty list passes.
    ''' </summary>
    Private Function VerifyTags(ByVal arrTags As List(Of String)) As Boolean
        For Each strTag As String In arrTags
            If PageHelper.IsTagValid(strTag) = False Then
                DisplayMessage(Resources.incentive.InvalidTagCharacter, True)
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Renders the editor content in a popup without saving. A SetContent failure only shows a
    ''' message, and the preview still proceeds when ValidatePage passes.
    ''' </summary>
    Private Sub btnPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkPreview.Click
        Dim strBody As String
        Dim strMessage As String = ""
        Dim objXmlDocument As XmlDocument
        Dim objAnchor As XmlElement
        ' Add mode takes the template from the query string, while edit mode uses the content's
        ' own template.
        Dim strTemplate As String = Request.QueryString.Item("template")

        objXmlDocument = New XmlDocument
        ' No resolver means external entities and DTDs are not fetched while parsing the body.
        objXmlDocument.XmlResolver = Nothing

        If GetCustomPage(ctlCustomPageContainer.CustomPageControl).SetContent(strMessage) = False Then
            DisplayMessage(strMessage, True)
        End If

        If ValidatePage(True, txtName) = False Then
            Return
        Else
            If Action = "edit" Then
                strTemplate = CurrentContent.Template
            End If
            divTitle.InnerText = txtName.Text
            strBody = GetCustomPage(ctlCustomPageContainer.CustomPageControl).TextContent

            Try
                ' The body is wrapped in a root element so that fragments with several top-level
                ' nodes parse, and every link is set to open in a new window. If the body is not
                ' well-formed XML, the exception is swallowed and the unmodified body is
                ' previewed.
                objXmlDocument.LoadXml("<content>" & strBody & "</content>")
                For Each objAnchor In objXmlDocument.SelectNodes("//a")
                    objAnchor.SetAttribute("target", "_blank")
                Next
                strBody = objXmlDocument.DocumentElement.InnerXml
            Catch ex As Exception
            End Try

            SetBody(strBody, strTemplate)

            ' Registering through ScriptManager makes the popup script run after partial postbacks
            ' as well.
            ScriptManager.RegisterClientScriptBlock(Page, Me.GetType, "previewscript", "SetPreviewSize();Global_ShowPopup('divPreviewContainer', null, 'divBackgroundDimmer');", True)
        End If
    End Sub

    ''' <summary>
    ''' A template with a public control is previewed through that control, with IsPreview set. If
    ''' the control fails to load, the error is logged and nothing is added; without a template or
    ''' public control, the body HTML is inserted directly.
    ''' </summary>
    Private Sub SetBody(ByVal strBody As String, ByVal strTemplate As String)
        If Not String.IsNullOrEmpty(strTemplate) AndAlso CustomPage.Definitions.ContainsKey(strTemplate) Then
            Dim objCustomPage As CustomPageManager.CustomPageDefinitionItem = CustomPage.Definitions(strTemplate)
            Dim ctlCustomPage As CustomPageBase

            If Not String.IsNullOrEmpty(objCustomPage.PublicControl) Then
                Try
                    ctlCustomPage = DirectCast(LoadControl(CustomPage.Definitions(strTemplate).PublicControl), CustomPageBase)
                    ctlCustomPage.IsPreview = True
                    ctlCustomPage.TextContent = strBody
                    divBody.Controls.Add(ctlCustomPage)
                Catch ex As Exception
                    LoggingManager.Log("Error loading template.", ex)
                End Try
            Else
                divBody.InnerHtml = strBody
            End If
        Else
            divBody.InnerHtml = strBody
        End If
    End Sub

    ''' <summary>
    ''' Returns "" for empty or null input, and returns the input unchanged when it is not
    ''' well-formed XML. Each Flash embed whose parent is an object element replaces that object in
    ''' the grandparent, so &lt;object&gt;&lt;param/&gt;&lt;embed
    ''' type="application/x-shockwave-flash"/&gt;&lt;/object&gt; becomes just the embed and the
    ''' object's other children are dropped.
    ''' </summary>
    Private Function ParseBody(ByVal strBody As String) As String
        Dim objXmlDocument As XmlDocument = New XmlDocument
        Dim strContent As String

        objXmlDocument.XmlResolver = Nothing

        If String.IsNullOrEmpty(strBody) Then
            Return ""
        Else
            Try
                objXmlDocument.LoadXml("<body>" & strBody & "</body>")
            Catch objException As Exception
                Return strBody
            End Try

            If Not objXmlDocument Is Nothing Then
                For Each objNode As XmlElement In objXmlDocument.SelectNodes("//embed[@type='application/x-shockwave-flash']")
                    If Not objNode.ParentNode Is Nothing Then
                        If Not objNode.ParentNode.ParentNode Is Nothing Then
                            If objNode.ParentNode.Name.ToLower() = "object" Then
                                objNode.ParentNode.ParentNode.ReplaceChild(objNode, objNode.ParentNode)
                            End If
                        End If
                    End If
                Next
                ' InnerXml strips the wrapping body element again.
                strContent = objXmlDocument.DocumentElement.InnerXml
            Else
                strContent = strBody
            End If

            Return strContent
        End If
    End Function
#End Region

    ''' <summary>
    ''' Autosave: stores a non-forced working copy and clears the client dirty flag. UpdatePage's
    ''' working-copy path never redirects, so control always returns here to turn the timer back on.
    ''' </summary>
    Private Sub ctlTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlTimer.Tick
        ctlTimer.Enabled = False

        UpdatePage(True, False, False, False)
        ExecuteScript("Global_IsDirty = false;", True)

        ctlTimer.Enabled = True
    End Sub
End Class
End Namespace
