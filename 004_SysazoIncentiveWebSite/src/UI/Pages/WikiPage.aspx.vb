Imports System.Text
Imports System.Web.UI

Imports Sysazo.Incentive.Web.Site.Helper

Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.UI.Pages
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Web.Helper

Namespace UI.Pages


    Partial Public Class WikiPage
        Inherits PageBase

        Protected WithEvents ctlMenu As Sysazo.Incentive.Web.Site.UI.Controls.Menu
        Protected WithEvents ctlTools As PageTools
        Protected WithEvents litTitle As WebControls.Literal
        Protected WithEvents divByline As WebControls.PlaceHolder
        Protected WithEvents ctlLikes As Likes
        Protected WithEvents ctlTags As TagView
        Protected WithEvents commentCount As HtmlControls.HtmlAnchor

        ''' <summary>
        ''' Contains a warning about the working copy.
        ''' </summary>
        Protected WithEvents workingcopy As HtmlControls.HtmlGenericControl
        Protected WithEvents draftlink As HtmlControls.HtmlAnchor

        ''' <summary>
        ''' The description.
        ''' </summary>
        Protected WithEvents desc As HtmlControls.HtmlGenericControl

        ''' <summary>
        ''' The body.
        ''' </summary>
        Protected WithEvents body As HtmlControls.HtmlGenericControl

        Protected WithEvents functions As HtmlControls.HtmlGenericControl
        Protected WithEvents ctlSubPages As SubPages
        Protected WithEvents ctlRelated As Related
        Protected WithEvents ctlComments As Comments
        Protected WithEvents ctlFiles As FileList
        Protected WithEvents ctlFrame As WidgetSingleFrame

        Private m_strCurrentUrl As String
        Protected ShowWidgetClass As String

#Region "Page Events"

        ''' <summary>
        ''' Happens in just before all pre-init functions occur.
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnPreInit(e As EventArgs)
            MyBase.OnPreInit(e)

            ''Validate the page: the token.
            ValidatePageRequest()

            ''Validate the page. Only the current page will be validated. The rest will be checked per item.
            ValidatePageRequest(Model.ContentType.Article)

            With DirectCast(Master, MasterPages.site)
                .SelectedMenu = "wiki"
                If CurrentContent.VisibilityState.Equals(Visibility.Visible) Then
                    .BodyCssClass = "wiki"
                Else
                    .BodyCssClass = "wikihidden"
                End If
                .HelpID = "article"

                'check on the article page for a search
                If SettingsManager.Get("general.searchinwiki", "0") = "1" Then
                    Dim top As Content = GetTopArticle()
                    If top IsNot Nothing Then
                        .SearchParent = top
                        .SearchWhat = "article"
                    End If
                End If
            End With

        End Sub


#Region " OnInit "
        ''' <summary>
        ''' Initializes the article content and the menus.
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)

            ''Initialize the Page Tools: passing the Menu Control.
            ''This is used to dynamically add items to the action bar.
            ctlTools.MenuReference = ctlMenu

            Dim strSlug As String = Me.CurrentContent.Slug


            Dim strbBody As New StringBuilder

            ''Check for a working copy notice.
            Dim helper As New WorkingCopyHelper(CurrentContent, UserManager.CurrentUser)
            Dim wcitem As WorkingCopyItem = Nothing
            ''The original URL. This is to check for possible redirects.
            m_strCurrentUrl = Me.CurrentContent.Url

            ''Check for actions: They can delete this page when parameter action is set to delete and token is their delete token.
            ''A comment's delete (with commentid) is the comments control's, which has redirected if it deleted.
            If Not String.IsNullOrEmpty(Me.Request.QueryString("action")) AndAlso _
               Me.Request.QueryString("action").Equals("delete") AndAlso _
               String.IsNullOrEmpty(Me.Request.QueryString("commentid")) AndAlso _
               Me.Request.QueryString("token") = PageHelper.DeleteToken() AndAlso _
               ContentManager.HasAccess(AccessMask.Delete, Me.CurrentContent.AccessMask) Then
                ''We need to delete this page.
                DeletePage()
            End If
            MacroManager.Run(Me.CurrentContent)

#Region " Content "

            Dim c As Content = Me.CurrentContent

            ''Title.
            litTitle.Text = c.Title

            ''Byline
            divByline.Controls.Add(New LiteralControl(PageHelper.GetChangedBy(c.CreatedBy, c.CreatedName, c.Created)))


            ''Description.
            If Not String.IsNullOrEmpty(c.Summary) Then
                desc.InnerHtml = c.Summary
                desc.Visible = True
            End If

            ''Body.
            SetBody(c.Body, c.Template)

            Dim iBlgPnt As Nullable(Of Integer) = Nothing

            ''Check if we can show comments.
            If SettingsManager.Get("general.allowcomments", "1") = "0" OrElse Not (c.AllowedChildren And Model.ContentType.Comment) = Model.ContentType.Comment Then
                ctlComments.Visible = False
            ElseIf c.CommentCount > 0 Then
                commentCount.HRef = String.Format("{0}#comments", c.Url)
                commentCount.InnerHtml = String.Format(Resources.incentive.CommentsWithCount, c.CommentCount)
                commentCount.Visible = True
            End If

            ''Check for files.
            If Not (CurrentContent.AllowedChildren And Model.ContentType.File) = Model.ContentType.File Then
                ctlFiles.Visible = False
            ElseIf Not ContentManager.HasAccess(AccessMask.Write, CurrentContent.AccessMask) AndAlso ContentManager.GetCount(Me.CurrentContent.ID, iBlgPnt, Model.ContentType.File) = 0 Then
                ctlFiles.Visible = False
            End If

            If Not ContentManager.HasAccess(AccessMask.Create, CurrentContent.AccessMask) Then
                If ContentManager.GetCount(Me.CurrentContent.ID, iBlgPnt, Model.ContentType.Article) = 0 Then
                    ctlSubPages.Visible = False
                End If
            End If

            ''Check for configuration values.
            If Not String.IsNullOrEmpty(CurrentContent.Attributes("incentive.showsubpages")) AndAlso CurrentContent.Attributes("incentive.showsubpages") = "0" Then
                ctlSubPages.Visible = False
            End If

            If Not String.IsNullOrEmpty(CurrentContent.Attributes("incentive.showrelations")) AndAlso CurrentContent.Attributes("incentive.showrelations") = "0" Then
                ctlRelated.Visible = False
            End If

            If Not String.IsNullOrEmpty(CurrentContent.Attributes("incentive.showwidgets")) AndAlso CurrentContent.Attributes("incentive.showwidgets") = "0" Then
                ctlFrame.Visible = False
                Me.ShowWidgetClass = "class=""articlefull"""
            End If

            If Not String.IsNullOrEmpty(CurrentContent.Attributes("incentive.showfunctions")) AndAlso CurrentContent.Attributes("incentive.showfunctions") = "0" Then
                functions.Visible = False
            End If
#End Region

#Region " Workingcopy "
            wcitem = helper.Get
            If Not wcitem Is Nothing Then
                workingcopy.Visible = True
                draftlink.HRef = String.Format("{0}pages/editpage.aspx?id={1}&action=edit", PathHelper.RootUrl, CurrentContent.Slug)
            End If
#End Region
            c = Nothing
#Region " Menus "

            ''Create a main menu. Top Level.
            ctlMenu.Items.Add(New MenuItem(Resources.incentive.Article))

            ''Load all possible menus.
            If ContentManager.HasAccess(AccessMask.Create, Me.CurrentContent.AccessMask) Then
                LoadCreateMenu()
            End If

            LoadEditMenu()
            LoadInformationMenu()

            ctlTags.LoadTags(Me.CurrentContent)


#End Region

            If Not Page.IsPostBack Then
                ContentHelper.IncrementViews(CurrentContent.ID)
            End If

        End Sub
#End Region

#End Region

#Region "Functions/ Routines"

        ''' <summary>
        ''' Deletes the current page.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub DeletePage()
            Dim contentParent As Content = CurrentContent.Parent

            ''Delete.
            Try
                ContentManager.Delete(CurrentContent.ID, True)
            Catch ex As Exception
                LoggingManager.Log("Error removing content.", ex)
                DisplayMessage(Resources.incentive.AnErrorHasOccurred)
                Return
            End Try

            ''Send it to someplace better.
            If contentParent Is Nothing Then
                Response.Redirect(String.Format("{0}wiki", PathHelper.RootUrl))
            Else
                Response.Redirect(contentParent.Url)
            End If

        End Sub


        ''' <summary>
        ''' Creates the Create menu items.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub LoadCreateMenu()

            ''Create the parent menu for the create menu items.
            Dim mnParent As New MenuItem(Resources.incentive.Create)
            mnParent.Items = New Generic.List(Of MenuItem)

            If (Me.CurrentContent.AllowedChildren And Model.ContentType.Article) = Model.ContentType.Article Then
                mnParent.Items.Add(New MenuItem(Nothing, Resources.incentive.CreateArticle, _
                                                Resources.incentive.AddWikiHelpText, "N", _
                                                String.Format("{0}pages/editpage.aspx?id={1}&action=add", _
                                                              PathHelper.RootUrl, _
                                                               Me.CurrentContent.slug), Nothing))
            End If
            If (Me.CurrentContent.AllowedChildren And Model.ContentType.Blog) = Model.ContentType.Blog Then
                mnParent.Items.Add(New MenuItem(Nothing, Resources.incentive.AddBlog, _
                                                Resources.incentive.AddBlogHelpText, _
                                                "B", _
                                                String.Format("{0}pages/editblog.aspx?id={1}&action=add", PathHelper.RootUrl, Me.CurrentContent.slug), Nothing))
            End If

            ''Check for templates as well.
            For Each cptmpl As CustomPageManager.CustomPageDefinitionItem In CustomPage.GetTemplates(CurrentContent)
                mnParent.Items.Add(New MenuItem( _
                    Nothing, _
                    CustomPage.GetName(cptmpl.ID), _
                    CustomPage.GetDescription(cptmpl.ID), _
                    Nothing, _
                    String.Format("{0}pages/editpage.aspx?id={1}&action=add&template={2}", PathHelper.RootUrl, _
                    CurrentContent.Slug, cptmpl.ID), Nothing))
            Next

            ''Check for an edit.
            If ContentManager.HasAccess(AccessMask.Write, Me.CurrentContent.AccessMask) Then
                mnParent.Items.Add(New MenuItem(Nothing, Resources.incentive.CustomizeCreateMenuItem, Resources.incentive.CustomizeCreateMenuItemDescription, "", String.Format("{0}pages/editcreatemenu.aspx?id={1}", PathHelper.RootUrl, CurrentContent.Slug), Nothing))
            End If

            If mnParent.Items.Count > 0 Then
                ctlMenu.Items.Add(mnParent)
            End If

        End Sub

        ''' <summary>
        ''' Load the Edit menu.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub LoadEditMenu()

            ''Create the parent menu.
            Dim mnParent As New MenuItem(Resources.incentive.Edit)
            mnParent.Items = New Generic.List(Of MenuItem)

            ''Add edit link and tags link. Requires writing rights.
            If ContentManager.HasAccess(AccessMask.Write, Me.CurrentContent.AccessMask) Then

                mnParent.Items.Add(New MenuItem(Nothing, Resources.incentive.EditThisArticle, Nothing, "e", _
                                                String.Format("{0}pages/editpage.aspx?id={1}&action=edit", _
                                                PathHelper.RootUrl, _
                                                Me.CurrentContent.slug), Nothing))

                ''Edit tags.
                mnParent.Items.Add(New MenuItem(Nothing, Resources.incentive.EditTags, Nothing, "t",
                                                String.Format("{0}pages/tagedit.aspx?id={1}",
                                                PathHelper.RootUrl,
                                                Me.CurrentContent.slug), Nothing))

            End If

            ''Set the permissions of this page. Requires customize rights.
            If ContentManager.HasAccess(AccessMask.Write, Me.CurrentContent.AccessMask) Then
                mnParent.Items.Add(New MenuItem(Nothing, Resources.incentive.SetPermissions, Nothing, "p",
                                                    String.Format("{0}pages/editpermission.aspx?id={1}",
                                                                  PathHelper.RootUrl,
                                                                  Me.CurrentContent.slug), Nothing))
            End If

            ''Move page. Requires writing rights.
            If ContentManager.HasAccess(AccessMask.Write, Me.CurrentContent.AccessMask) Then

                mnParent.Items.Add(New MenuItem(Nothing, Resources.incentive.MoveCopyThisArticle, Nothing, "v",
                                                    String.Format("{0}pages/movepage.aspx?id={1}",
                                                                   PathHelper.RootUrl,
                                                                   Me.CurrentContent.slug), Nothing))

                Dim varType = SettingsManager.Get("general.sortsubpages", "")
                If String.IsNullOrEmpty(varType) Then
                    ''Sort subpages. Only enable when it is not in the global setting.
                    mnParent.Items.Add(New MenuItem(Nothing, Resources.incentive.SortPages, Nothing, "o", _
                                                    String.Format("{0}pages/sortpages.aspx?id={1}", PathHelper.RootUrl, CurrentContent.Slug), Nothing))
                End If

            End If

            ''Delete page. Requires delete rights.
            If ContentManager.HasAccess(AccessMask.Delete, Me.CurrentContent.AccessMask) Then

                ''We want a confirm() here.
                Dim mn As New MenuItem(Nothing, Resources.incentive.DeleteThisArticle, Nothing, "d", "#", Nothing)
                mn.ClientClick = String.Format("if (window.confirm('{0}')){{document.location.href = '{1}?action=delete&token={2}';}}", Resources.incentive.RemoveQuestion, Me.CurrentContent.Url, PageHelper.DeleteToken())
                mnParent.Items.Add(mn)
            End If

            If mnParent.Items.Count > 0 Then
                ctlMenu.Items.Add(mnParent)
            End If
        End Sub

        ''' <summary>
        ''' Show the information menu.
        ''' </summary>
        ''' <remarks>
        ''' This is what the user usually sees when he looks at an article. Fairly simple reading rights apply here.
        ''' </remarks>
        Private Sub LoadInformationMenu()
            ''View menu. All users can access this menu.
            ''The child pages of this article.
            Dim children = ContentManager.GetChildren(CurrentContent.ID, Model.ContentType.Article Or Model.ContentType.Blog)
            Dim strUrl = String.Format("{0}wiki/{1}/info", PathHelper.RootUrl, CurrentContent.Slug)
            Dim mnView As New MenuItem(Nothing, Resources.incentive.View, Nothing, Nothing, strUrl, Nothing)
            mnView.Items = New Generic.List(Of MenuItem)


            ''Add the menu item Properties. The parent menu item is at the same link.
            mnView.Items.Add(New MenuItem(Nothing, Resources.incentive.Properties, Resources.incentive.PropertiesArticleDescription, Nothing, strUrl, Nothing))

            ''Subpages will be displayed whenever sub pages is shown.
            If Me.ctlSubPages.Visible = True Then
                mnView.Items.Add(New MenuItem(Nothing, String.Format("{0} ({1})", Resources.incentive.Children, children.Count), Nothing, Nothing, String.Format("{0}#children", CurrentContent.URL), Nothing))
            End If

            ''Links to comments.
            If Me.ctlComments.Visible = True Then
                mnView.Items.Add( _
                    New MenuItem(Nothing, _
                        String.Format("{0} ({1})", Resources.incentive.Comments, CurrentContent.CommentCount), _
                        Nothing, Nothing, _
                        String.Format("{0}#comments", CurrentContent.URL), Nothing))
            End If

            ''Links to files.
            If Me.ctlFiles.Visible = True Then
                mnView.Items.Add( _
                    New MenuItem( _
                        Nothing, _
                        String.Format("{0} ({1})", Resources.incentive.Files, CurrentContent.FileCount), _
                        Nothing, _
                        Nothing, _
                        String.Format("{0}#files", CurrentContent.URL), Nothing))
            End If

            ''Revisions can only show when there is at least one revision.
            If CurrentContent.Revisions.Count > 0 Then
                mnView.Items.Add(New MenuItem(Nothing, String.Format("{0} ({1})", Resources.incentive.Revisions, CurrentContent.Revisions.Count), Nothing, Nothing, strUrl, Nothing))
            End If

            ctlMenu.Items.Add(mnView)
        End Sub

        ''' <summary>
        ''' Sets the body text.
        ''' </summary>
        ''' <param name="strBody"></param>
        ''' <param name="strTemplate"></param>
        ''' <remarks></remarks>
        Private Sub SetBody(ByVal strBody As String, ByVal strTemplate As String)
            ''Check if this article is a special with a template.
            ''In that case the template will render the content.
            If Not String.IsNullOrEmpty(CurrentContent.Template) AndAlso CustomPage.Definitions.ContainsKey(strTemplate) Then
                Dim item As CustomPageManager.CustomPageDefinitionItem = CustomPage.Definitions(strTemplate)

                ''If there is no public control which can display the item; simply display the text.
                If Not String.IsNullOrEmpty(item.PublicControl) Then
                    Dim p As CustomPageBase
                    Try
                        p = DirectCast(LoadControl(CustomPage.Definitions(strTemplate).PublicControl), CustomPageBase)
                        p.IsPreview = True
                        p.TextContent = strBody
                        body.Controls.Add(p)
                    Catch ex As Exception
                        body.InnerHtml = String.Format("Error loading template. Error message: {0}", ex.Message)
                        LoggingManager.Log("Error loading template.", ex)
                    End Try

                    Return
                End If

            End If

            ''Show the HTML text only.
            body.InnerHtml = strBody

        End Sub

#End Region

    End Class


End Namespace
