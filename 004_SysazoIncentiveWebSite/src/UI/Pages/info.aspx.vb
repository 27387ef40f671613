' Shows and edits the properties of the current content item: read-only facts, publish window,
' unique name, allowed child types, visibility and display flags, plus a revision list with two
' radio columns for picking a pair to compare. OnPreInit validates the request and styles the
' master page, and OnInit fills the controls. The form is seeded from the content only on the
' first request, so on postback the user's edits are kept. btnSave_Click writes the form back and
' redirects. The radio handlers keep the chosen row indices in hidden fields, because the member
' fields start again on each request, and then rebind the list so the enabling rules follow the
' new pair; lnkCompare_Click builds the compare URL from those same hidden fields.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Collections
Imports Sysazo.Incentive.Extensions
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports RadioButton = System.Web.UI.WebControls.RadioButton
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.Helper
Imports Sysazo.Incentive.Web.Site.UI.Controls

Namespace UI.Pages
Partial Public Class InfoPage
    Inherits PageBase

#Region " Members "

    ''' <summary>
    ''' Row index checked in the left column; left radios are enabled only on rows above the right
    ''' selection.
    ''' </summary>
    Private m_intLeftSelected As Integer
    ''' <summary>
    ''' Row index checked in the right column; right radios are enabled only on rows below the left
    ''' selection.
    ''' </summary>
    Private m_intRightSelected As Integer
    ''' <summary>
    ''' Revision list cached for one request, so repeated GetRevisions calls don't insert the extra
    ''' entries twice.
    ''' </summary>
    Private m_objRevisions As IList(Of Model.Revision)

#End Region


#Region " Events "

    ''' <summary>
    ''' Validates the request before anything reads CurrentContent, then picks menu and body style:
    ''' articles belong to the wiki section, all other types to the blog section.
    ''' </summary>
    Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
        MyBase.OnPreInit(e)

        ValidatePageRequest()

        With CType(Master, MasterPageBase)
            If CurrentContent.Type = Model.ContentType.Article Then
                .SelectedMenu = "wiki"
                .BodyCssClass = "settings wiki"
            Else
                .SelectedMenu = "blog"
                .BodyCssClass = "settings blog"
            End If
            .HelpID = "info"
        End With

    End Sub

    ''' <summary>
    ''' Fills read-only fields on every request, seeds editable fields and revisions only on the
    ''' first one, and applies access and type restrictions each time.
    ''' </summary>
    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)

        txtID.Text = CurrentContent.ID.ToString()
        txtAuthor.Text = PageHelper.GetChangedBy(CurrentContent.CreatedBy, CurrentContent.CreatedName, CurrentContent.Created, False)
        txtLastChanged.Text = PageHelper.GetChangedBy(CurrentContent.ModifiedBy, CurrentContent.ModifiedName, CurrentContent.Modified, False)
        txtNumberOfViews.Text = CurrentContent.Views.ToString()
        ' Seeding only on the first request lets the values posted back by the user survive until
        ' btnSave_Click reads them.
        If Not Page.IsPostBack Then

            ' Either date alone reveals the publish panel; calling ShowPublish twice is harmless.
            If CurrentContent.VisibleFrom.HasValue Then
                ctlPublishDate.SelectedDate = CurrentContent.VisibleFrom.Value
                ShowPublish()
            End If
            If CurrentContent.VisibleTo.HasValue Then
                ctlExpireDate.SelectedDate = CurrentContent.VisibleTo.Value
                ShowPublish()
            End If
            txtUniqueName.Text = CurrentContent.Slug
            ' AllowedChildren is a bit set; masking with one type gives that type back only if its
            ' bit is on, e.g. Comment set and File clear ticks comments but not files.
            chkAllowComments.Checked = ((CurrentContent.AllowedChildren.Value And Model.ContentType.Comment) = Model.ContentType.Comment)
            chkAllowFiles.Checked = ((CurrentContent.AllowedChildren.Value And Model.ContentType.File) = Model.ContentType.File)
            chkVisible.Checked = CurrentContent.Visible
            ' A missing or empty attribute counts as on, so only a stored value other than "1"
            ' (such as "0") unticks the box.
            chkShowSubPages.Checked = IIf(String.IsNullOrEmpty(CurrentContent.Attributes("incentive.showsubpages")) OrElse CurrentContent.Attributes("incentive.showsubpages") = "1", True, False)
            chkShowRelations.Checked = IIf(String.IsNullOrEmpty(CurrentContent.Attributes("incentive.showrelations")) OrElse CurrentContent.Attributes("incentive.showrelations") = "1", True, False)
            chkShowWidgets.Checked = IIf(String.IsNullOrEmpty(CurrentContent.Attributes("incentive.showwidgets")) OrElse CurrentContent.Attributes("incentive.showwidgets") = "1", True, False)
            chkShowFunctions.Checked = IIf(String.IsNullOrEmpty(CurrentContent.Attributes("incentive.showfunctions")) OrElse CurrentContent.Attributes("incentive.showfunctions") = "1", True, False)

            ' Under a hidden parent the visibility box is locked to its stored value.
            If CurrentContent.Parent IsNot Nothing AndAlso Not CurrentContent.Parent.Visible Then
                chkVisible.Enabled = False
            End If
        End If
        ' Users without Administer rights still see the values but lose the save button and the
        ' labels of the editable sections.
        If Not ContentManager.HasAccess(CurrentContent.ID, AccessMask.Administer) Then
            btnSave.Visible = False
            lblUniqueName.Visible = False
            lblFunctions.Visible = False
            lblPublishDate.Visible = False
        End If
        ctlForm.Title = String.Format(Resources.incentive.PropertiesRelatedTo, CurrentContent.Title.Ellipsis(40))
        btnCancel.HRef = CurrentContent.Url


        ' Default comparison is row 0 against row 1; the hidden fields carry this pair into later
        ' postbacks.
        If Not Page.IsPostBack Then
            m_intLeftSelected = 0
            hdnLeft.Value = "0"
            m_intRightSelected = 1
            hdnRight.Value = "1"
            LoadRevisions()
        End If

        ' Blogs and posts don't use the four display flags, so their boxes are hidden; their
        ' stored attributes are still rewritten on save from the unchanged box state.
        If TypeOf (CurrentContent) Is Blog OrElse TypeOf (CurrentContent) Is Post Then
            chkShowSubPages.Visible = False
            chkShowRelations.Visible = False
            chkShowWidgets.Visible = False
            chkShowFunctions.Visible = False
        End If

        ' Client-side reveal: shows the publish panel, hides the link itself and returns false so
        ' the link doesn't navigate.
        ancSetPublish.Attributes.Add("onclick", String.Format("document.getElementById('{0}').style.display='block';this.style.display='none';return false;", divPublish.ClientID))

    End Sub

    ''' <summary>
    ''' Server-side counterpart of the client reveal, used when dates already exist: removes the
    ''' link and resets the panel's inline style.
    ''' </summary>
    Private Sub ShowPublish()
        ancSetPublish.Visible = False
        divPublish.Attributes.Add("style", "")
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Counts data rows during a bind; since each request binds at most once, row indices start at
    ''' 0 and match the radio values.
    ''' </summary>
    Private m_intCounter As Integer = 0

    ''' <summary>
    ''' An empty list hides the compare link and shows the no-revisions notice, but is still bound
    ''' so the repeater renders empty.
    ''' </summary>
    Private Sub LoadRevisions()

        Dim objRevisions As IList(Of Model.Revision) = GetRevisions()

        If objRevisions.Count = 0 Then
            lnkCompare.Visible = False
            pNoRevisions.Visible = True
        End If

        repRevisions.DataSource = objRevisions
        repRevisions.DataBind()
    End Sub

    ''' <summary>
    ''' Builds the list newest first: the working copy (version -1) if the signed-in user has one,
    ''' then an entry for the current body and title (version 0), then the stored revisions.
    ''' </summary>
    Private Function GetRevisions() As IList(Of Model.Revision)
        Dim intRevisions As Integer
        Dim objRevision As Model.Revision
        Dim objItem As Web.Site.Helper.WorkingCopyItem = Nothing
        Dim objHelper As Web.Site.Helper.WorkingCopyHelper

        If m_objRevisions Is Nothing Then
            'load revisions
            m_objRevisions = CurrentContent.Revisions
            ' Stored count taken before the extra entries are inserted, for the empty check below.
            intRevisions = m_objRevisions.Count

            'insert creation
            objRevision = New Model.Revision
            With objRevision
                .Body = CurrentContent.Body
                .Title = CurrentContent.Title
                .Version = 0
                .Created = CurrentContent.Modified
                .CreatedBy = CurrentContent.ModifiedBy
                .CreatedName = CurrentContent.ModifiedName
            End With
            m_objRevisions.Insert(0, objRevision)

            'insert working copy
            If Not UserManager.CurrentUser.ID.Equals(-1) Then
                ' Skipped when the current user ID is -1.
                objHelper = New Web.Site.Helper.WorkingCopyHelper(CurrentContent, UserManager.CurrentUser)
                objItem = objHelper.Get()

                If objItem IsNot Nothing Then
                    objRevision = New Model.Revision
                    With objRevision
                        .Summary = objItem.Description
                        .Body = objItem.Body
                        .Created = objItem.CreatedDate
                        .CreatedBy = UserManager.CurrentUser.ID
                        .CreatedName = UserManager.CurrentUser.Name
                        .Version = -1
                        .Title = objItem.Name
                    End With

                    ' Inserted at 0 after the version 0 entry, so the working copy becomes row 0.
                    m_objRevisions.Insert(0, objRevision)
                End If
            End If

            'None at all? Clear the collection
            If intRevisions = 0 AndAlso objItem Is Nothing Then
                ' With no stored revisions and no working copy only the version 0 entry is left,
                ' e.g. 0 stored gives one row, which is dropped so LoadRevisions shows the notice.
                m_objRevisions.Clear()
            End If

            'return
            Return m_objRevisions
        Else
            'already loaded
            Return m_objRevisions
        End If
    End Function

    ''' <summary>
    ''' Saves the form onto CurrentContent, persists it, propagates child rules to post comments and
    ''' redirects to the possibly renamed content.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim objContent As Global.Sysazo.Incentive.Model.Content
        Dim strOriginalSlug As String

        'Check if a new slug is entered
        strOriginalSlug = ""
        objContent = CurrentContent

        ' Case-insensitive, so "About" against slug "about" asks for no new slug.
        If Not txtUniqueName.Text.ToLower.Equals(objContent.Slug.ToLower) Then
            ' GetSlug turns the entered text into a slug; it is applied only when non-empty and
            ' different from the current one.
            strOriginalSlug = ContentManager.GetSlug(txtUniqueName.Text, True)
        End If

        'Change content
        If Not String.IsNullOrEmpty(strOriginalSlug) AndAlso Not strOriginalSlug.Equals(objContent.Slug) Then
            'Send a new unique slug
            objContent.Slug = strOriginalSlug
        End If

        With objContent
            ' Or sets the bit; Xor would toggle, so it is applied only after checking the bit is
            ' on, e.g. with Comment set Xor clears it, without the check it would turn it back on.
            If chkAllowComments.Checked Then
                .AllowedChildren = .AllowedChildren Or Model.ContentType.Comment
            Else
                If (.AllowedChildren And CType(Model.ContentType.Comment, Byte)) = Model.ContentType.Comment Then
                    .AllowedChildren = .AllowedChildren Xor Model.ContentType.Comment
                End If
            End If

            If chkAllowFiles.Checked Then
                .AllowedChildren = .AllowedChildren Or Model.ContentType.File
            Else
                If (.AllowedChildren And CType(Model.ContentType.File, Byte)) = Model.ContentType.File Then
                    .AllowedChildren = .AllowedChildren Xor Model.ContentType.File
                End If
            End If

            .Visible = chkVisible.Checked
            .VisibleFrom = ctlPublishDate.SelectedDate
            .VisibleTo = ctlExpireDate.SelectedDate

            ' Creation date changes only when a value is picked.
            If created.SelectedDate IsNot Nothing Then
                .Created = created.SelectedDate.Value
            End If
        End With

        'Save the content
        ContentManager.Update(objContent, False)
        ' Visibility is applied after Update, and the display attributes are stored separately
        ' afterwards through SetAttributes.
        ContentManager.SetVisibility(objContent)

        ' Boolean.GetHashCode gives 1 for True and 0 for False, so the stored "1"/"0" matches the
        ' test used when seeding the boxes.
        objContent.Attributes("incentive.showsubpages") = chkShowSubPages.Checked.GetHashCode.ToString
        objContent.Attributes("incentive.showrelations") = chkShowRelations.Checked.GetHashCode.ToString
        objContent.Attributes("incentive.showwidgets") = chkShowWidgets.Checked.GetHashCode.ToString
        objContent.Attributes("incentive.showfunctions") = chkShowFunctions.Checked.GetHashCode.ToString
        ContentManager.SetAttributes(objContent)

        ' For posts, each comment child gets the post's final AllowedChildren and is saved.
        If (objContent.Type = Model.ContentType.Post) Then

            'Give comments the same access rules as their parent containers
            For Each objChildContent As Global.Sysazo.Incentive.Model.Content In ContentManager.GetChildren(objContent.ID, Model.ContentType.Comment)
                objChildContent.AllowedChildren = objContent.AllowedChildren
                ContentManager.Update(objChildContent, False)
            Next

        End If

        ' Reloaded so the redirect uses the URL that reflects a changed slug.
        objContent = ContentManager.Get(CurrentContent.ID)
        Response.Redirect(objContent.Url)
    End Sub

    Private Sub repRevisions_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repRevisions.ItemDataBound

        Dim objRevision As Model.Revision
        Dim strComment As String = ""

        ' Header, footer and separator items are skipped, so m_intCounter counts only revision
        ' rows.
        If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then

            objRevision = CType(e.Item.DataItem, Model.Revision)

            Dim strRevisionLink As String = String.Format("{0}/info/{1}", CurrentContent.Url, objRevision.Version)
            Dim strUserLink As String = String.Format("{0}user/{1}", PathHelper.RootUrl(), objRevision.CreatedBy)

            If Not String.IsNullOrEmpty(objRevision.ChangeDescription) Then
                ' The change description is HTML-encoded because it goes into a Literal as markup.
                strComment = String.Format("({0})", Server.HtmlEncode(objRevision.ChangeDescription))
            End If

            ' Version 0 and the working copy (-1) get text without a link; stored revisions link
            ' to "<url>/info/<version>".
            If objRevision.Version.Equals(0) Then
                DirectCast(e.Item.FindControl("litRevision"), Literal).Text = String.Format(Resources.incentive.RevisionCreatedByNoLink, PageHelper.GetChangedBy(objRevision.CreatedBy, objRevision.CreatedName, objRevision.Created, False), strComment)
            Else
                If objRevision.Version.Equals(-1) Then
                    DirectCast(e.Item.FindControl("litRevision"), Literal).Text = String.Format(Resources.incentive.RevisionCreatedWorkingCopy, PageHelper.GetChangedBy(objRevision.CreatedBy, objRevision.CreatedName, objRevision.Created, False), strComment)
                Else
                    DirectCast(e.Item.FindControl("litRevision"), Literal).Text = String.Format(Resources.incentive.RevisionCreatedBy, strRevisionLink, objRevision.Version, PageHelper.GetChangedBy(objRevision.CreatedBy, objRevision.CreatedName, objRevision.Created, False), strComment)
                End If
            End If

            With DirectCast(e.Item.FindControl("radLeft"), RadioButton)
                ' The value attribute holds the row index, which the radio handlers copy into the
                ' hidden fields.
                .Attributes.Add("value", m_intCounter.ToString)
                ' With left 0 and right 2: left radios enabled on rows 0 and 1, right radios on
                ' rows 1 onward, row 0 checked left and row 2 checked right.
                .Enabled = m_intCounter < m_intRightSelected
                .Checked = m_intCounter = m_intLeftSelected
            End With

            With DirectCast(e.Item.FindControl("radRight"), RadioButton)
                .Attributes.Add("value", m_intCounter.ToString)

                'enable or disable by state
                .Enabled = m_intCounter > m_intLeftSelected

                'off limit
                If m_intLeftSelected > m_intCounter Then
                    .Enabled = False
                End If

                .Checked = m_intCounter = m_intRightSelected
            End With

            m_intCounter = m_intCounter + 1
        End If

    End Sub

    ''' <summary>
    ''' Saves the chosen left index, rereads both indices (a failed parse leaves 0) and rebinds so
    ''' the enabling reflects the new pair.
    ''' </summary>
    Protected Sub radLeft_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim radCurrent As RadioButton

        radCurrent = CType(sender, RadioButton)
        hdnLeft.Value = radCurrent.Attributes("value")

        Int32.TryParse(hdnLeft.Value, m_intLeftSelected)
        Int32.TryParse(hdnRight.Value, m_intRightSelected)

        LoadRevisions()
    End Sub

    ''' <summary>
    ''' Same as the left handler but records the right index.
    ''' </summary>
    Protected Sub radRight_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim radCurrent As RadioButton

        radCurrent = CType(sender, RadioButton)
        hdnRight.Value = radCurrent.Attributes("value")

        Int32.TryParse(hdnLeft.Value, m_intLeftSelected)
        Int32.TryParse(hdnRight.Value, m_intRightSelected)

        LoadRevisions()
    End Sub

    ''' <summary>
    ''' Sends row indices, not version numbers, e.g. left 0 and right 1 give
    ''' "&lt;root&gt;wiki/&lt;slug&gt;/compare/0/1".
    ''' </summary>
    Private Sub lnkCompare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkCompare.Click
        Response.Redirect(String.Format("{0}wiki/{1}/compare/{2}/{3}", PathHelper.RootUrl(), CurrentContent.Slug, hdnLeft.Value, hdnRight.Value))
    End Sub

#End Region

End Class
End Namespace
