' Creates a new blog or edits an existing one, and builds the blog's access control list from the
' writer and reader choices made on the form. OnPreInit checks access, OnInit fills the controls,
' and OnLoad rebuilds the writer and reader selections from the stored access list when editing.
' Picked writers and readers are kept in ViewState as comma-joined strings: writers as "id,name"
' and readers as "id,name,type". The repeater handlers and ProcessAcl both read these lists.
' Publishing goes through AddPage or UpdatePage, which call SaveConfig, ProcessAcl, the content
' save and then SaveAvatar, in that order, before redirecting to the blog.
Imports System.Collections.Generic
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports Sysazo.Incentive
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Content = Sysazo.Incentive.Model.Content
Imports Sysazo.Incentive.Extensions
Imports Sysazo.Incentive.Web.Helper

Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.Site.Security
Imports Sysazo.Incentive.Web.Site.UI.Managers
Imports Telerik.Web.UI

Namespace UI.Pages

    Partial Public Class EditBlog
        Inherits PageBase

#Region " Fields "

        ''' <summary>
        ''' Default number of postings shown. In edit mode LoadConfig replaces it with the
        ''' "blog.nbofpostings" attribute, and the value seeds ctlPostings.InitalValue.
        ''' </summary>
        Private m_intNbOfPostings As Integer = 10
        ''' <summary>
        ''' Default length in characters that picks the radIngress item. LoadConfig replaces it with
        ''' "blog.nbofchars" when that attribute is present.
        ''' </summary>
        Private m_intNbOfChars As Integer = 250
        Private m_intPageSize As Integer = 10


#End Region

#Region " Overrides "

        ''' <summary>
        ''' The "createblog" policy is checked on every request, whether adding or editing.
        ''' </summary>
        Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
            MyBase.OnPreInit(e)

            ' Check if User can Create Blogs
            CheckPolicy("createblog")

            ' Check if User can View Blogs
            If Not String.IsNullOrEmpty(Request.QueryString("id")) Then
                ' When an id is given in the query string, the caller must also pass Administer
                ' access and the "blog" policy.
                CheckPageAccess(AccessMask.Administer)
                CheckPolicy("blog")
            End If

            ' CType throws InvalidCastException if the page runs under a master page of another
            ' type.
            With CType(Master, MasterPages.site)
                .SelectedMenu = "blog"
                .BodyCssClass = "settings blog"
                .HelpID = "editblog"
            End With
        End Sub


        ''' <summary>
        ''' The control setup here runs before posted form values are applied, so on postback the
        ''' values the user typed still replace those set by PopulatePage.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)

            ' Load Controls on Page Load
            If Not Page.IsPostBack Then
                ' These three run only on the first request, so each list is filled once per page
                ' visit and not again on postbacks.
                LoadTemplates()
                LoadAvatar()
                LoadCustomPages()
            End If

            ' Fill Page Components
            PopulatePage(Action)

            ' Cancel returns to the item being edited, or to blogstart.aspx under the site root
            ' when there is no current item.
            If CurrentContent IsNot Nothing Then
                anchorCancel.HRef = CurrentContent.Url
            Else
                anchorCancel.HRef = PathHelper.RootUrl() + "pages/blogstart.aspx"
            End If

            ' Set Page Meta Information
            ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.BlogSpace, Resources.incentive.Blog)
        End Sub

        ' Internally DataBind the Repeter and the RadioButtonList
        Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
            ' OnLoad only does work in edit mode. It rebuilds the writer and reader radio choices
            ' and repeaters from CurrentContent.AccessControlList on the first request.
            MyBase.OnLoad(e)

            'Load Aren and Covenanters in Edit Mode Upon Page Load
            If Action.Equals("edit") Then

                ' Holds the Everyone group when that group has a read-only entry. Despite its name
                ' it is a group. It decides whether Everyone is added to the reader list and which
                ' reader option is selected.
                Dim ownerUser As UserGroup = Nothing

                ' Override page settings if page is blogpost
                If CurrentContent.Parent IsNot Nothing Then
                    ' An item with a parent gets no co-author or reader controls. This matches
                    ' UpdatePage, which only rewrites the access list when Parent is Nothing.
                    lblCoAuthor.Visible = False
                    lblReaders.Visible = False
                Else
                    ' Load Writers and Readers on Page Load
                    If Not Page.IsPostBack Then

                        ' Sort Writers in ViewState collection
                        ' If a group is found with read and write, it clears and sets 'Everyone'
                        Dim writers As IList(Of String) = SelectedWriters
                        ' Only a user entry whose mask is exactly Read|Write|Create counts as a
                        ' writer, so an entry with any other mask is skipped. An Everyone entry
                        ' with that exact mask discards the writers found so far and selects the
                        ' first option. For example, with [user 7 R|W|C, Everyone R|W|C], "7,name"
                        ' is added and then cleared, and radWriters ends at index 0.
                        For Each acl As AccessControlEntry In CurrentContent.AccessControlList
                            If acl.UserID IsNot Nothing AndAlso acl.AccessMask = (AccessMask.Read Or AccessMask.Write Or AccessMask.Create) Then
                                Dim user As User = UserManager.Get((acl.UserID))
                                If user IsNot Nothing Then writers.Add(String.Format("{0},{1}", user.ID, user.Name))
                            ElseIf acl.UserGroupID IsNot Nothing Then
                                If acl.UserGroupID = UserManager.Everyone.ID AndAlso acl.AccessMask = (AccessMask.Read Or AccessMask.Write Or AccessMask.Create) Then
                                    writers.Clear()
                                    radWriters.SelectedIndex = 0
                                    Exit For
                                End If
                            End If
                        Next
                        ' The getter returns a fresh list when ViewState is empty, so the setter
                        ' call is what stores the rebuilt list. With no writers and no Everyone
                        ' entry, radWriters keeps its markup default.
                        If writers.Count > 0 Then
                            SelectedWriters = writers
                            radWriters.SelectedIndex = 2
                            divSelectWriters.Visible = True
                            With rptWriters
                                .DataSource = writers
                                .DataBind()
                            End With
                        End If


                        ' Sort Readers in ViewState collection
                        Dim Readers As IList(Of String) = SelectedReaders
                        ' Only entries whose mask is exactly Read count here. A user becomes
                        ' "id,name,User", and any group other than Everyone becomes
                        ' "id,name,UserGroup". An entry without a UserID is read as a group, and
                        ' UserGroupID.Value is taken.
                        For Each acl As AccessControlEntry In CurrentContent.AccessControlList
                            Dim user As User = Nothing
                            Dim group As UserGroup = Nothing
                            If acl.AccessMask = AccessMask.Read Then
                                If acl.UserID IsNot Nothing Then
                                    user = UserManager.Get((acl.UserID))
                                Else
                                    group = UserManager.GetUserGroup(acl.UserGroupID.Value)
                                End If

                                'Add User or Group to Readers as need be for Edit Mode
                                If user IsNot Nothing Then
                                    Readers.Add(String.Format("{0},{1},{2}", user.ID, user.Name, AccessType.User.ToString))
                                ElseIf group IsNot Nothing Then
                                    If Not group.ID.Equals(UserManager.Everyone.ID) Then
                                        Readers.Add(String.Format("{0},{1},{2}", group.ID, group.Name, AccessType.UserGroup.ToString))
                                    Else
                                        ownerUser = group
                                    End If
                                End If
                            End If
                        Next

                        ' When specific readers exist, Everyone is appended to the list if it had
                        ' a read-only entry, and the third option is shown. Otherwise the first
                        ' option is chosen if Everyone has any entry with the Read bit set; (mask
                        ' Or Read) = mask tests that bit. For example, Everyone with R|W|C is not
                        ' exactly Read, but it still has the bit, so the index is 0. With no
                        ' Everyone read entry the index is 1.
                        If Readers.Count > 0 Then
                            If ownerUser IsNot Nothing Then Readers.Add(String.Format("{0},{1},{2}", ownerUser.ID, ownerUser.Name, AccessType.UserGroup.ToString))
                            SelectedReaders = Readers
                            radReaders.SelectedIndex = 2
                            divSelectReaders.Visible = True
                            With rptReaders
                                .DataSource = Readers
                                .DataBind()
                            End With
                        Else
                            If ownerUser IsNot Nothing OrElse (CurrentContent.AccessControlList.Count > 0 AndAlso CurrentContent.AccessControlList.Where(Function(x) x.UserGroupID = UserManager.Everyone.ID And (x.AccessMask Or AccessMask.Read) = x.AccessMask).Any()) Then
                                radReaders.SelectedIndex = 0
                            Else
                                radReaders.SelectedIndex = 1
                            End If
                        End If

                    End If
                End If
            End If
        End Sub

#End Region

#Region " Properties "

        ' Writers of the Blog
        Private Property SelectedWriters() As IList(Of String)
            Get
                ' Keys are prefixed with ClientID. On a miss the getter stores one new list but
                ' returns a different one, so callers must assign the list back through the setter
                ' after changing it. When a list is already stored, the same instance is returned.
                Dim objWriters = ViewState(Me.ClientID + "_SelectedWriters")
                If objWriters Is Nothing Then
                    ViewState(Me.ClientID + "_SelectedWriters") = New List(Of String)
                    Return New List(Of String)
                End If

                Return CType(objWriters, List(Of String))
            End Get
            Set(ByVal value As IList(Of String))
                ViewState(Me.ClientID + "_SelectedWriters") = value
            End Set
        End Property


        ' Readers of the Blog
        Private Property SelectedReaders() As IList(Of String)
            Get
                ' Works like SelectedWriters: on a miss the returned list is not the stored one,
                ' so changes only stick once they are assigned back.
                Dim objReaders = ViewState(Me.ClientID + "_SelectedReaders")

                If objReaders Is Nothing Then
                    ViewState(Me.ClientID + "_SelectedReaders") = New List(Of String)
                    Return New List(Of String)
                End If

                Return CType(objReaders, List(Of String))
            End Get
            Set(ByVal value As IList(Of String))
                ViewState(Me.ClientID + "_SelectedReaders") = value
            End Set
        End Property


#End Region

#Region " Methods "

        ' Execute Is Called Only One Time On The Page
        Private Sub PopulatePage(ByVal strAction As String)
            ' Called from OnInit on every request, not only the first, so edit mode copies
            ' CurrentContent into the form each time. Action values other than "edit" and "add"
            ' leave the form as it is.
            If strAction.Equals("edit") Then
                frmEdit.Title = Resources.incentive.EditBlog
                frmEdit.Description = Resources.incentive.EditThisBlog
                btnPublish.Text = Resources.incentive.Save

                lblAuthor.Visible = False

                txtTitle.Text = CurrentContent.Title
                ' Summary is HTML-decoded for display in the text box. AddPage and UpdatePage
                ' store the text-box value after the Tidy extension.
                txtDescription.Text = Server.HtmlDecode(CurrentContent.Summary)
                txtBlogspot.Content = CurrentContent.Body
                ' Relies on LoadCustomPages having filled lstCustomPages earlier in OnInit. Its
                ' "None" item has an empty value, so an empty Template selects it.
                lstCustomPages.SelectedValue = CurrentContent.Template

                LoadConfig(CurrentContent)

                ' The avatar field stays visible only when AllowedChildren includes the Blog bit.
                ' For example, Post|Article And Blog gives 0, which differs from Blog, so the
                ' field is hidden. AddPage always sets the Blog bit.
                If Not CType(CurrentContent.AllowedChildren And Model.ContentType.Blog, Byte?) = CByte(Model.ContentType.Blog) Then lblAvatar.Visible = False

            ElseIf strAction.Equals("add") Then
                frmEdit.Title = Resources.incentive.CreateBlog
                frmEdit.Description = Resources.incentive.CreateBlogDescription
                btnPublish.Text = Resources.incentive.Publish

                ' Automatic Title
                If Not String.IsNullOrEmpty(Request.QueryString("name")) Then
                    txtTitle.Text = Request.QueryString("name")
                End If

                ' Selects the first theme; LoadTemplates gives the default template the empty
                ' value.
                If rdoThemes.Items.Count > 0 Then rdoThemes.SelectedIndex = 0

                ' Setting 10 postings as default
                ctlPostings.InitalValue = m_intNbOfPostings

                ' The minor-change box is hidden because only UpdatePage reads it, as the second
                ' argument of ContentManager.Update.
                blnMinor.Visible = False
            End If


        End Sub

        Private Sub LoadAvatar()
            ' An existing avatar is shown as a 200-pixel thumbnail. CurrentContent is cast to
            ' Blog, so editing a non-Blog item here would throw InvalidCastException.
            If Action = "edit" AndAlso CType(CurrentContent, Blog).Avatar IsNot Nothing Then
                pImage.Controls.Add(New System.Web.UI.LiteralControl(String.Format("<p><img src=""{0}"" alt=""Avatar"" /></p>", PathHelper.ResolveUrl(CType(CurrentContent, Blog).Avatar.GetThumbUrl(200)))))
                locAvatar.Text = Resources.incentive.ReplaceAvatar
            Else
                pImage.InnerHtml = Resources.incentive.NoAvatarUploaded
                locAvatar.Text = Resources.incentive.AddAvatar
            End If
        End Sub

        Private Sub LoadTemplates()
            Dim manager As New BlogTemplateManager
            Dim item As BlogTemplateItem
            Dim lst As ListItem
            For Each item In manager.BlogTemplates.Values
                If item.IsDefault Then
                    ' The default template gets an empty value. SaveConfigValue then removes
                    ' "blog.template" instead of storing it, and LoadConfig maps a missing
                    ' attribute back to "", which selects this item again.
                    lst = New ListItem(manager.GetName(item.ID), String.Empty)
                Else
                    lst = New ListItem(manager.GetName(item.ID), item.ID)
                End If
                lst.Attributes.Add("title", manager.GetDesciption(item.ID))
                rdoThemes.Items.Add(lst)
            Next

            ' With one template or none there is nothing to choose, so the label is hidden.
            If rdoThemes.Items.Count <= 1 Then lblTemplate.Visible = False
        End Sub


        ''' <summary>
        ''' Custom pages are offered for blogs. The first item, "None", has an empty value, so
        ''' saving it leaves Template empty.
        ''' </summary>
        Private Sub LoadCustomPages()
            Dim manager As New CustomPageManager("blog")
            Dim definitions As Dictionary(Of String, CustomPageManager.CustomPageDefinitionItem) = manager.Definitions
            lstCustomPages.Items.Add(New ListItem(Resources.incentive.None, String.Empty))
            Dim custompageitem As CustomPageManager.CustomPageDefinitionItem
            Dim i As Integer

            For Each custompageitem In definitions.Values
                ' Only definitions whose Type is "blog" are listed, and i counts them. With none,
                ' the list and its label are hidden and "None" stays selected.
                If custompageitem.Type = "blog" Then
                    i += 1
                    lstCustomPages.Items.Add(New ListItem(manager.GetName(custompageitem.ID), custompageitem.ID))
                End If
            Next
            If i = 0 Then
                lstCustomPages.SelectedIndex = 0
                lblCustomPages.Visible = False
                lstCustomPages.Visible = False
            End If
        End Sub

#Region " Save and Publish "

        ''' <summary>
        ''' Both paths pass True, so anything saved from this page is visible.
        ''' </summary>
        Private Sub btnSaveAndPublish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPublish.Click
            If Action = "add" Then
                AddPage(True)
            ElseIf Action = "edit" Then
                UpdatePage(True)
            End If
        End Sub

#End Region

#Region " Save Avatar "

        ''' <summary>
        ''' Attaches the uploaded image as the blog's avatar. It returns without change when there
        ''' is no upload or the file is not a web image. The upload is first copied into a new
        ''' unique temp directory, and its path goes to the File through UploadedPath.
        ''' </summary>
        Private Sub SaveAvatar(ByVal ParentPage As Content)
            Dim AvatarFile As File = Nothing
            Dim upload As UploadedFile = ctlUpload.UploadedFile
            If upload Is Nothing OrElse Not ImageManager.IsWebImage(upload.FileName) Then Return

            Dim dir As IO.DirectoryInfo = FileManager.CreateUniqueTempDirectory
            Dim tmppath As String = System.IO.Path.Combine(dir.FullName, upload.GetName)
            upload.SaveAs(tmppath, True)

            ' Only edit mode reuses the existing avatar; adding always creates a new file.
            If Action = "edit" Then
                AvatarFile = CType(CurrentContent, Blog).Avatar
            End If

            ' An existing avatar is updated in place, gets the parent's current access list, and
            ' has its thumbnails regenerated. UpdatePage assigns the new list to CurrentContent
            ' before calling this method, so the avatar gets the rewritten list.
            If AvatarFile IsNot Nothing Then
                With AvatarFile
                    .MimeType = upload.ContentType
                    .Size = CType(upload.ContentLength, Long)
                    .Title = upload.GetName
                    .UploadedPath = tmppath
                End With

                ContentManager.Update(AvatarFile, False)
                ContentManager.SetAccessControlList(AvatarFile.ID, ParentPage.AccessControlList, False, AccessMask.None)
                ImageManager.RecreateThumbnails(AvatarFile)
            Else
                ' A new avatar is a child File of the page, marked with attribute avatar = "1". It
                ' gets the parent's access list.
                AvatarFile = New File()
                With AvatarFile
                    .ParentID = ParentPage.ID
                    .Title = upload.GetName
                    .MimeType = upload.ContentType
                    .Size = CType(upload.ContentLength, Long)
                    .UploadedPath = tmppath
                    .Attributes("avatar") = "1"
                End With
                ContentManager.Insert(AvatarFile, False)
                ContentManager.SetAccessControlList(AvatarFile.ID, ParentPage.AccessControlList, False, AccessMask.None)
            End If
        End Sub

#End Region

#Region " Add Page "

        ''' <summary>
        ''' Validates the title, copies the form into a new Blog, builds its access list, then
        ''' stores it. SaveConfig runs before Insert so the settings attributes are saved with the
        ''' blog. SaveAvatar runs after Insert so the avatar is attached to a blog that is already
        ''' stored.
        ''' </summary>
        Private Sub AddPage(ByVal blnVisible As Boolean)
            Dim blog As New Blog
            Dim intAuthorID As Integer
            Dim colAccess As New List(Of AccessControlEntry)

            If String.IsNullOrEmpty(txtTitle.Text) Then
                DisplayMessage(Resources.incentive.EnterATitleForTheBlog)
                Return
            End If

            With blog
                ' With a current item the new blog becomes its child; otherwise ParentID is left
                ' unset.
                If CurrentContent IsNot Nothing Then .ParentID = CurrentContent.ID
                .Title = txtTitle.Text
                .Summary = txtDescription.Text.Tidy
                .Body = txtBlogspot.Content
                .Visible = blnVisible
                ' Sets the Blog bit that PopulatePage checks when deciding whether to show the
                ' avatar field on edit.
                .AllowedChildren = Model.ContentType.Blog Or Model.ContentType.Post Or Model.ContentType.Article
                .Template = lstCustomPages.SelectedValue

                ' Author
                If radAuthor.SelectedValue <> Resources.incentive.MeString Then
                    If Integer.TryParse(radAuthor.SelectedValue, intAuthorID) Then
                        .CreatedBy = intAuthorID
                        colAccess.Add(New AccessControlEntry(intAuthorID, Nothing, AccessMask.All))
                    Else
                        DisplayMessage(Resources.incentive.SelectAUserFromSearch)
                        Return
                    End If
                End If
                ' The current user always gets All as well, even when another author was chosen.
                ' ProcessAcl then merges writer and reader entries into this list.
                colAccess.Add(New AccessControlEntry(UserManager.CurrentUser.ID, Nothing, AccessMask.All))
                .AccessControlList = ProcessAcl(colAccess)

                SaveConfig(blog)
                ContentManager.Insert(blog, True)
                SaveAvatar(blog)
            End With

            ' Response.Redirect ends the request after the save, so nothing after it runs.
            Response.Redirect(blog.Url)
        End Sub

#End Region

#Region " Update Page "

        ''' <summary>
        ''' Copies the form into CurrentContent and saves it. The second argument of Update is True
        ''' unless the minor-change box is checked.
        ''' </summary>
        Private Sub UpdatePage(ByVal blnVisible As Boolean)
            Dim colAccess As New List(Of AccessControlEntry)
            If String.IsNullOrEmpty(txtTitle.Text) Then
                DisplayMessage(Resources.incentive.EnterATitleForTheBlog)
                Return
            End If

            With CurrentContent
                .Title = txtTitle.Text
                .Body = txtBlogspot.Content
                .Summary = txtDescription.Text.Tidy
                .Visible = blnVisible
                .Template = lstCustomPages.SelectedValue
            End With

            SaveConfig(CurrentContent)
            ContentManager.Update(CurrentContent, Not blnMinor.Checked)

            ' Only a top-level blog has its access list rewritten. The creator gets All, and,
            ' unlike AddPage, the editing user gets no entry of their own. The list goes to the
            ' item, to its Blog and Post children through SetChildAcl, and to the posts' files.
            If CurrentContent.Parent Is Nothing Then
                colAccess.Add(New AccessControlEntry(CurrentContent.CreatedBy, Nothing, AccessMask.All))
                colAccess = ProcessAcl(colAccess)
                ContentManager.SetAccessControlList(CurrentContent.ID, colAccess, False, AccessMask.Administer)
                ContentHelper.SetChildAcl(CurrentContent.ID, Model.ContentType.Blog Or Model.ContentType.Post, colAccess, AccessMask.Administer)

                SetAclForPosts(colAccess)
                ' Must come before SaveAvatar, which copies ParentPage.AccessControlList onto the
                ' avatar file.
                CurrentContent.AccessControlList = colAccess
            End If

            SaveAvatar(CurrentContent)

            Response.Redirect(CurrentContent.Url)
        End Sub

        ''' <summary>
        ''' The files of the blog's posts get the blog's access list too (the posts themselves get
        ''' it through SetChildAcl).
        ''' </summary>
        Private Sub SetAclForPosts(ByVal colAccess As List(Of AccessControlEntry))
            ' Only direct Post children of the current blog are walked.
            For Each objPost As Content In ContentManager.GetChildren(CurrentContent.ID, Model.ContentType.Post)
                ContentHelper.SetChildAcl(objPost.ID, Model.ContentType.File, colAccess, AccessMask.Administer)
            Next
        End Sub

#End Region

#Region " Menu "

        ''' <summary>
        ''' Merges writer and reader choices into the given list and returns the same list, modified
        ''' in place. Options are matched by comparing SelectedValue with localized resource
        ''' strings, so the radio item values must equal those strings. When neither writer option
        ''' is selected, no writer entries are added.
        ''' </summary>
        Private Function ProcessAcl(ByVal colAccess As List(Of AccessControlEntry)) As List(Of AccessControlEntry)

            ' A Nothing argument starts an empty list, so the result is never Nothing.
            If colAccess Is Nothing Then colAccess = New List(Of AccessControlEntry)

            '' Writers

            If radWriters.SelectedValue = Resources.incentive.ChooseWriters Then
                ' An existing user entry, such as the author's All entry, gains Write|Create;
                ' otherwise a new Read|Write|Create entry is added. For example, with [5 All] and
                ' writers ["5,Ann","8,Bo"], user 5 becomes All|Write|Create and user 8 is added
                ' with R|W|C.
                For Each strBlock As String In SelectedWriters
                    Dim blnFound As Boolean = False
                    For Each colACLBlock As AccessControlEntry In colAccess
                        If colACLBlock.UserID IsNot Nothing Then
                            If Integer.Parse(strBlock.Split(","c)(0)) = colACLBlock.UserID Then
                                colACLBlock.AccessMask = colACLBlock.AccessMask Or AccessMask.Write Or AccessMask.Create
                                blnFound = True
                            End If

                        End If
                    Next
                    If Not blnFound Then
                        colAccess.Add(New AccessControlEntry(Integer.Parse(strBlock.Split(","c)(0)), Nothing, AccessMask.Read Or AccessMask.Write Or AccessMask.Create))
                    End If
                Next

            ElseIf radWriters.SelectedValue = Resources.incentive.Everyone Then
                ' Everyone writers: an existing Everyone entry gains Read|Write|Create, or a new
                ' one is added with that mask.
                Dim blnFound As Boolean = False
                For Each colACLBlock As AccessControlEntry In colAccess
                    If colACLBlock.UserGroupID IsNot Nothing Then
                        If UserManager.Everyone.ID = colACLBlock.UserGroupID Then
                            colACLBlock.AccessMask = colACLBlock.AccessMask Or AccessMask.Write Or AccessMask.Read Or AccessMask.Create
                            blnFound = True
                        End If
                    End If
                Next

                If Not blnFound Then colAccess.Add(New AccessControlEntry(Nothing, UserManager.Everyone.ID, AccessMask.Read Or AccessMask.Write Or AccessMask.Create))
            End If

            '' Readers

            ' Everyone
            If radReaders.SelectedValue = Resources.incentive.All Then
                ' All readers: Read is added to the Everyone entry, which may already have been
                ' created by the writer step, or a read-only Everyone entry is added.
                Dim blnFound As Boolean = False
                For Each colACLBlock As AccessControlEntry In colAccess
                    If colACLBlock.UserGroupID IsNot Nothing Then
                        If UserManager.Everyone.ID = colACLBlock.UserGroupID Then
                            colACLBlock.AccessMask = colACLBlock.AccessMask Or AccessMask.Read
                            blnFound = True
                        End If

                    End If
                Next
                If Not blnFound Then colAccess.Add(New AccessControlEntry(Nothing, UserManager.Everyone.ID, AccessMask.Read))

                ' Specific Readers
            ElseIf radReaders.SelectedValue = Resources.incentive.ChooseReaders Then
                ' Group readers are added as new Read entries without a duplicate check, including
                ' the Everyone group that OnLoad may have appended. User readers merge Read into
                ' an existing entry for the same user, or are added with Read only.
                For Each strBlock As String In SelectedReaders
                    If strBlock.Split(","c)(2).Equals(AccessType.UserGroup.ToString) Then
                        colAccess.Add(New AccessControlEntry(Nothing, Integer.Parse(strBlock.Split(","c)(0)), AccessMask.Read))
                    Else
                        Dim blnFound As Boolean = False
                        For Each colACLBlock As AccessControlEntry In colAccess
                            If colACLBlock.UserID IsNot Nothing Then
                                If Integer.Parse(strBlock.Split(","c)(0)) = colACLBlock.UserID Then
                                    colACLBlock.AccessMask = colACLBlock.AccessMask Or AccessMask.Read
                                    blnFound = True
                                End If
                            End If
                        Next
                        If Not blnFound Then colAccess.Add(New AccessControlEntry(Integer.Parse(strBlock.Split(","c)(0)), Nothing, AccessMask.Read))
                    End If
                Next
            End If

            Return colAccess
        End Function

#End Region

#Region " Config "

        ''' <summary>
        ''' An empty value removes the attribute, so LoadConfig falls back to its defaults the next
        ''' time.
        ''' </summary>
        Private Sub SaveConfigValue(ByVal strConfigName As String, ByVal strConfigValue As String, ByVal objPage As Content)
            If Not String.IsNullOrEmpty(strConfigValue) Then
                objPage.Attributes(strConfigName) = strConfigValue
            Else
                objPage.Attributes.Remove(strConfigName)
            End If
        End Sub

        Private Sub LoadConfig(ByVal objPage As Content)
            ' Integer.TryParse sets the field to 0 when the text is not a valid integer, so a
            ' non-numeric attribute replaces the default with 0 and does not keep it.
            If Not String.IsNullOrEmpty(objPage.Attributes("blog.nbofchars")) Then Integer.TryParse(objPage.Attributes("blog.nbofchars"), m_intNbOfChars)
            If Not String.IsNullOrEmpty(objPage.Attributes("blog.nbofpostings")) Then Integer.TryParse(objPage.Attributes("blog.nbofpostings"), m_intNbOfPostings)

            ctlPostings.InitalValue = m_intNbOfPostings
            ' If no radIngress item has this value, SelectedIndex is -1 and the first item is
            ' used.
            radIngress.SelectedValue = m_intNbOfChars.ToString
            If radIngress.SelectedIndex = -1 Then radIngress.SelectedIndex = 0

            ' A missing "blog.template" maps to "", the value of the default template item. An
            ' unknown value also falls back to the first item.
            rdoThemes.SelectedValue = CStr((IIf(String.IsNullOrEmpty(objPage.Attributes("blog.template")), "", objPage.Attributes("blog.template"))))
            If rdoThemes.SelectedIndex = -1 Then rdoThemes.SelectedIndex = 0
        End Sub

        ''' <summary>
        ''' Writes the three blog settings as content attributes on the object; the caller saves the
        ''' object.
        ''' </summary>
        Private Sub SaveConfig(ByVal objPage As Content)
            SaveConfigValue("blog.nbofchars", radIngress.SelectedValue.ToString, objPage)
            SaveConfigValue("blog.nbofpostings", ctlPostings.Value.ToString, objPage)
            SaveConfigValue("blog.template", rdoThemes.SelectedValue, objPage)
        End Sub

#End Region

#Region " Control Children "

#Region " Authors "

        ''' <summary>
        ''' "Me" hides the owner picker. The other option shows it only when no owner has been
        ''' picked yet, that is while lnkEditOwner is hidden.
        ''' </summary>
        Private Sub radAuthor_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles radAuthor.SelectedIndexChanged
            If radAuthor.SelectedValue = Resources.incentive.MeString Then
                divSelectOwner.Visible = False
            ElseIf lnkEditOwner.Visible = False Then
                divSelectOwner.Visible = True
            End If
        End Sub

        ''' <summary>
        ''' Only users can be owners; group clicks are ignored. The pick is stored in item 1's text
        ''' and value, where AddPage parses the id.
        ''' </summary>
        Private Sub ctlOwner_UserClicked(ByVal ID As Integer, ByVal Name As String, ByVal Type As AccessType) Handles ctlOwner.UserClicked
            If Type = AccessType.User Then
                radAuthor.Items(1).Text = Name
                radAuthor.Items(1).Value = ID.ToString
                divSelectOwner.Visible = False
                lnkEditOwner.Visible = True
            End If
        End Sub

        ''' <summary>
        ''' Reopens the picker so a different owner can be chosen.
        ''' </summary>
        Private Sub lnkEditOwner_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkEditOwner.Click
            divSelectOwner.Visible = True
            lnkEditOwner.Visible = False
        End Sub

#End Region

#Region " Writers "

        ''' <summary>
        ''' Leaving "choose writers" hides the repeater and rebinds it with no data source set in
        ''' this request. SelectedWriters stays in ViewState, but ProcessAcl ignores it unless that
        ''' option is selected again.
        ''' </summary>
        Private Sub radWriters_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radWriters.SelectedIndexChanged
            If radWriters.SelectedValue = Resources.incentive.ChooseWriters Then
                divSelectWriters.Visible = True
                If SelectedWriters.Count > 0 Then
                    rptWriters.DataSource = SelectedWriters
                    rptWriters.DataBind()
                End If
            Else
                divSelectWriters.Visible = False
                rptWriters.DataBind()
            End If
        End Sub

        ''' <summary>
        ''' Only users can be writers. The duplicate check compares the id before the first comma,
        ''' so clicking user 7 when "7,Ann" is already listed shows a message and adds nothing.
        ''' </summary>
        Private Sub ctlWriters_UserClicked(ByVal ID As Integer, ByVal Name As String, ByVal Type As AccessType) Handles ctlWriters.UserClicked
            Dim Writers As IList(Of String) = SelectedWriters
            If Type = AccessType.User Then
                For Each item As String In Writers
                    If item.Split(","c)(0) = ID.ToString Then
                        ' Error 1 : user Has Already Been Added To List
                        DisplayMessage(Resources.incentive.UserAlreadyAddedToPage, True)
                        Return
                    End If
                Next
                Writers.Add(String.Format("{0},{1}", ID, Name))
                SelectedWriters = Writers
                With rptWriters
                    .DataSource = Writers
                    .DataBind()
                End With
            End If
        End Sub

        Private Sub rptWriters_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles rptWriters.ItemDataBound
            If e.Item.ItemType = ListItemType.AlternatingItem OrElse e.Item.ItemType = ListItemType.Item Then
                ' The whole stored string becomes the CommandArgument, so lnkRemove_Command can
                ' remove that exact entry. The displayed name is the second field.
                Dim strStorage As String = e.Item.DataItem.ToString
                Dim strName As String = e.Item.DataItem.ToString.Split(","c)(1)

                CType(e.Item.FindControl("lnkRemove"), LinkButton).CommandArgument = strStorage
                CType(e.Item.FindControl("spanName"), HtmlGenericControl).InnerText = strName
            End If
        End Sub

        Protected Sub lnkRemove_Command(ByVal sender As Object, ByVal e As CommandEventArgs)
            Dim Writers As IList(Of String) = SelectedWriters
            ' Removes the first entry equal to the argument. The list is assigned back so the
            ' change persists even if the getter returned a fresh list.
            Writers.Remove(e.CommandArgument.ToString)
            SelectedWriters = Writers
            With rptWriters
                .DataSource = Writers
                .DataBind()
            End With
        End Sub

#End Region

#Region " Readers "

        ''' <summary>
        ''' Unlike the writers toggle, this only changes visibility and does not rebind; ProcessAcl
        ''' reads SelectedReaders only when "choose readers" is selected.
        ''' </summary>
        Private Sub radReaders_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles radReaders.SelectedIndexChanged
            If radReaders.SelectedValue = Resources.incentive.ChooseReaders Then
                divSelectReaders.Visible = True
                rptReaders.Visible = True
            Else
                divSelectReaders.Visible = False
                rptReaders.Visible = False
            End If
        End Sub

        ''' <summary>
        ''' A duplicate must match both id and type, so user 3 and group 3 can both be listed, as
        ''' "3,Ann,User" and "3,Staff,UserGroup".
        ''' </summary>
        Private Sub ctlReaders_UserClicked(ByVal ID As Integer, ByVal Name As String, ByVal Type As AccessType) Handles ctlReaders.UserClicked
            Dim Readers As IList(Of String) = SelectedReaders
            For Each item As String In Readers
                If item.Split(","c)(0) = ID.ToString Then
                    If item.Split(","c)(2) = Type.ToString Then
                        ' Error 1 : user Has Already Been Added To List
                        DisplayMessage(Resources.incentive.UserAlreadyAddedToPage, True)
                        Return
                    End If
                End If
            Next
            Readers.Add(String.Format("{0},{1},{2}", ID, Name, Type.ToString))
            SelectedReaders = Readers
            With rptReaders
                .DataSource = Readers
                .DataBind()
            End With
        End Sub

        Private Sub rptReaders_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles rptReaders.ItemDataBound
            If e.Item.ItemType = ListItemType.AlternatingItem OrElse e.Item.ItemType = ListItemType.Item Then
                Dim strStorage As String = e.Item.DataItem.ToString
                Dim strName As String = e.Item.DataItem.ToString.Split(","c)(1)
                ' The third field is parsed back into AccessType to choose the "(group)" or
                ' "(user)" suffix shown after the name.
                Dim Type As AccessType = CType([Enum].Parse(GetType(AccessType), e.Item.DataItem.ToString.Split(","c)(2)), AccessType)
                Dim strType As String
                If Type = AccessType.UserGroup Then
                    strType = String.Format(" ({0})", Resources.incentive.UserGroup)
                Else
                    strType = String.Format(" ({0})", Resources.incentive.User)
                End If

                CType(e.Item.FindControl("lnkRemove"), LinkButton).CommandArgument = strStorage
                CType(e.Item.FindControl("spanName"), HtmlGenericControl).InnerText = strName + strType
            End If
        End Sub

        Protected Sub lnkRemoveReader_Command(ByVal sender As Object, ByVal e As CommandEventArgs)
            Dim Readers As IList(Of String) = SelectedReaders
            ' Same removal rule as the writers list: the first exact match of the stored string
            ' goes, and the list is assigned back to ViewState.
            Readers.Remove(e.CommandArgument.ToString)
            SelectedReaders = Readers
            With rptReaders
                .DataSource = Readers
                .DataBind()
            End With
        End Sub

#End Region

#End Region

#End Region

    End Class


End Namespace
