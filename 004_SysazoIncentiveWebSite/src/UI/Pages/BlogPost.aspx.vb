Imports System.Text
Imports System.Web.UI
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Site.Helper
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.UI.Managers
Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Extensions
Imports Sysazo.Incentive.Configuration

Namespace UI.Pages
Partial Public Class BlogPost
    Inherits PageBase

    Protected HiddenFilesClass As String

    Protected Overrides Sub OnPreInit(ByVal e As EventArgs)
        MyBase.OnPreInit(e)

        ' Validate page access
        ValidatePageRequest()

        ' Validate content type
        ValidatePageRequest(Model.ContentType.Post)

        ' Tag the page with the blog menu so that it is displayed correctly
        Dim _Master As MasterPages.site = CType(Master, MasterPages.site)
        _Master.SelectedMenu = "blog"
        _Master.BodyCssClass = "post"
        _Master.HelpID = "post"

        ' If searching within the blog is enabled, set the search context
        If SettingsManager.Get("general.searchinblog", "0") = "1" Then
            _Master.SearchWhat = "blog"
            _Master.SearchParent = CurrentContent.Parent
        End If
        _Master = Nothing
    End Sub

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)
        ctlTools.MenuReference = ctlMenu

        ' Load the working copy object for verification and ensure user access
        Dim _WorkingCopyHelper As New WorkingCopyHelper(CurrentContent, UserManager.CurrentUser)
        Dim _WorkingCopy As WorkingCopyItem = Nothing

        ' Check if user wants to delete blog post (a comment's delete, with commentid, is the comments control's)
        If Request.QueryString("action") = "delete" AndAlso String.IsNullOrEmpty(Request.QueryString("commentid")) AndAlso Request.QueryString("token") = PageHelper.DeleteToken() AndAlso ContentManager.HasAccess(AccessMask.Delete, CurrentContent.AccessMask) Then
            ContentManager.Delete(CurrentContent.Id, True)
            Response.Redirect(CurrentContent.Parent.Url)
        End If

        ' Run macros
        MacroManager.Run(CurrentContent)

        ' Remove the comments control if comments are disabled, or if comments are not allowed for this blog post
        If SettingsManager.Get("general.allowcomments", "1") = "0" OrElse Not (CurrentContent.AllowedChildren And Model.ContentType.Comment) = Model.ContentType.Comment Then ctlComments.Visible = False

        ' Hide the files if files are not allowed for this blog post, if there are no files to show,
        ' or if showing files on blogs is disabled
        If Not (CurrentContent.AllowedChildren And Model.ContentType.File) = Model.ContentType.File OrElse (Not ContentManager.HasAccess(CurrentContent.Id, Model.AccessMask.Read) AndAlso ContentManager.GetCount(CurrentContent.Id, Nothing, Model.ContentType.File) = 0) OrElse SettingsManager.Get("general.showfilesonblogs", "0") = "0" Then
            ctlFiles.Visible = False
            HiddenFilesClass = "class=""hiddenfiles"""
        End If

        ' Load working copy, this is done by checking the owner of the working copy
        _WorkingCopy = _WorkingCopyHelper.Get()
        If _WorkingCopy IsNot Nothing Then

            ' Display draft
            workingcopy.Visible = True

            ' Display link to edit work
            draftlink.HRef = String.Format("{0}pages/editpage.aspx?id={1}&action=edit", PathHelper.RootUrl(), CurrentContent.Slug)

        End If

        ' Update views
        If Not Page.IsPostBack Then
            ContentHelper.IncrementViews(CurrentContent.Id)
            ContentHelper.IncrementViews(CurrentContent.ParentId.Value)
        End If

        ' Populate blog object
        PopulateBlogPosting()

        ' Load header
        LoadHeader()

        ' Add linkback metadata
        AddLinkBack()

    End Sub

    ''' <summary>
    ''' Adds linkback metadata in Trackback and Pingback
    ''' Note: This standard was announced from www.movabletype.org
    ''' </summary>
    Private Sub AddLinkBack()

        ' Add trackback xml rss code
        If SettingsManager.Get("general.enabletrackback", "0") = "1" Then

            Dim cachedContent As New StringBuilder
            With cachedContent
                ' Pay attention to: dc:identifier must be guid that never changes
                ' In our case we use the absolute url of the content
                .Append("<!-- <rdf:RDF ")
                .Append("xmlns:rdf=""http://www.w3.org/1999/02/22-rdf-syntax-ns#"" ")
                .Append("xmlns:dc=""http://purl.org/dc/elements/1.1/"" ")
                .Append("xmlns:trackback=""http://madskills.com/public/xml/rss/module/trackback/"">")
                .Append("<rdf:Description ")
                .AppendFormat("rdf:about=""{0}"" ", CurrentContent.AbsoluteUrl)
                .AppendFormat("dc:identifier=""{0}"" ", CurrentContent.AbsoluteUrl)
                .AppendFormat("dc:title=""{0}"" ", Server.HtmlEncode(CurrentContent.Title))
                .AppendFormat("trackback:ping=""{0}trackback.ashx?id={1}"" />", IncentiveConfiguration.Current.RootUrl, CurrentContent.Id)
                .AppendLine("</rdf:RDF> -->")
            End With

            ' Add content to the literal
            trackback.Text = cachedContent.ToString()

        End If

        ' Add pingback link rel
        If SettingsManager.Get("general.enablepingback", "0") = "1" Then

            ' Create new link rel node
            Dim rel As New HtmlControls.HtmlLink
            With rel
                .Attributes("rel") = "pingback"
                .Href = String.Format("{0}pingback.ashx", IncentiveConfiguration.Current.RootUrl)
            End With

            ' Assign it
            Page.Header.Controls.Add(rel)

        End If

    End Sub

    Private Sub PopulateBlogPosting()

        ' Set title & published date
        litTitle.Text = Server.HtmlEncode(CurrentContent.Title)
        divByline.Controls.Add(New LiteralControl(String.Format("{0}, {1} {2}", PageHelper.GetChangedBy(CurrentContent.CreatedBy, CurrentContent.CreatedName, CurrentContent.Created), CurrentContent.Views, Resources.incentive.Views)))

        ' Load tags, if any
        ctlTags.LoadTags(CurrentContent)

        ' If comments are not allowed for this blog post, than remove the comments control
        If Not (CurrentContent.AllowedChildren And Model.ContentType.Comment) = Model.ContentType.Comment Then ctlComments.Visible = False

        ' Set summary
        If Not String.IsNullOrEmpty(CurrentContent.Summary) Then
            divSummary.InnerHtml = CurrentContent.Summary
        Else
            divSummary.Visible = False
        End If

        ' Set content
        divContent.InnerHtml = CurrentContent.Body

        ' Retrieve the next or previous pages 
        anchorHome.HRef = CurrentContent.Parent.Url
        Dim _ContentList As IList(Of Content) = ContentManager.GetChildren(CurrentContent.Parent.Id, Model.ContentType.Post)
        Dim _Next As Content = Nothing
        Dim _Previous As Content = Nothing

        For i As Integer = 0 To _ContentList.Count - 1

            ' If the current content found than save next and break
            If _ContentList(i).Id = CurrentContent.Id Then

                ' Save next content
                If i < (_ContentList.Count - 1) Then _Next = _ContentList(i + 1)

                ' If previous if the first item, than quit
                If i <= 0 Then Exit For

                ' Save previous item
                _Previous = _ContentList(i - 1)

                ' We found the current item, stop looking
                Exit For

            End If
        Next

        ' Populate the previous link with the item that follows in the list
        If _Next IsNot Nothing Then
            With anchorPrevious
                .HRef = _Next.Url
                .Title = _Next.Title
                .InnerHtml = "&laquo; " + Server.HtmlEncode(_Next.Title.Ellipsis(20))
            End With
        Else
            With anchorPrevious
                .HRef = ""
                .InnerHtml = ""
            End With
        End If

        ' Populate the next link with the item that precedes in the list
        If _Previous IsNot Nothing Then
            With anchorNext
                .HRef = _Previous.Url
                .Title = _Previous.Title
                .InnerHtml = Server.HtmlEncode(_Previous.Title.Ellipsis(20)) + " &raquo;"
            End With
        Else
            With anchorNext
                .HRef = ""
                .InnerHtml = ""
            End With
        End If

    End Sub

    Private Sub LoadHeader()

        ' Load the custom HTML header, retrieve it from the parent object (blog) 
        Dim content As Control = Nothing
        Dim templateManager As New BlogTemplateManager()
        content = templateManager.LoadTemplate(Page, CurrentContent.Parent)

        ' Add the loaded header, only if any
        If content IsNot Nothing Then
            divHeader.Controls.Add(content)
        End If

    End Sub

End Class
End Namespace
