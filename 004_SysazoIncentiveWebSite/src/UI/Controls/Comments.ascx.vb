Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Extensions
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.UI.Managers
Imports System.Web.UI
Imports Sysazo.Incentive.Web.Site.UI
Namespace UI.Controls
Partial Public Class Comments
    Inherits UserControlBase

#Region " Public Properties "

    ''' <summary>
    ''' Content assigned by the host. While it stays Nothing, the property below falls back to the
    ''' page's CurrentContent.
    ''' </summary>
    Private m_objCurrentContent As Content
    ''' <summary>
    ''' This represents content
    ''' </summary>
    ''' <remarks>A property that is used to be able to set the current content page
    ''' without having to set the property on the Page object.</remarks>
    Public Property CurrentContentPage() As Content
        Get
            ' An explicitly assigned value wins, so the control can show comments for content
            ' other than the page's own.
            If m_objCurrentContent IsNot Nothing Then
                Return m_objCurrentContent
            End If

            Return CurrentContent
        End Get
        Set(ByVal value As Content)
            m_objCurrentContent = value
        End Set
    End Property


#End Region

#Region " Page Events "


    Protected Overrides Sub OnInit(ByVal e As EventArgs)

        MyBase.OnInit(e)

        ' For a current user whose ID is anything but -1, the name, mail and web address inputs
        ' are hidden. Later steps read name.Visible to decide whether those external fields are
        ' filled in or saved.
        If UserManager.CurrentUser IsNot Nothing Then
            If UserManager.CurrentUser.ID <> -1 Then
                ' Hide form elements for categorize user
                name.Visible = False
                email.Visible = False
                url.Visible = False
            End If
        End If

        ' Without content there is nothing to comment on, so the whole control hides and no menu,
        ' action or list is built.
        If Me.CurrentContentPage Is Nothing Then
            Me.Visible = False
            Return
        End If

        Dim objAccess As AccessMask = ContentManager.GetAccessMask(CurrentContentPage.ID)
        Dim intCommentID As Integer

        ' The menu gets this heading item first and the add/edit item last, after the query action
        ' has been handled.
        menu.Items.Add(New UI.MenuItem(Resources.incentive.Comments))

        Dim addComment As New UI.MenuItem
        With addComment
            ' The item only opens the comment form in the browser, and its javascript:void(0) Url
            ' keeps the link from navigating.
            .ClientClick = "ShowCommentForm(this);"
            If Request.QueryString("action") = "edit" Then
                .Text = Resources.incentive.EditComment
            Else
                .Text = Resources.incentive.AddComment
            End If

            .Url = "javascript:void(0);"
        End With

        ' The action, commentid and token query values come from the like, edit and delete links
        ' that RenderComments writes.
        Select Case Request.QueryString("action")
            Case "edit"
                If Integer.TryParse(Request.QueryString("commentid"), intCommentID) Then
                    Dim objComment As Content = ContentManager.Get(intCommentID)
                    If objComment IsNot Nothing Then

                            ' Editing is allowed for anyone with Administer rights on the comment
                            ' or for its author. Otherwise the form stays empty and the request
                            ' falls through to a normal render.
                            If ContentManager.HasAccess(AccessMask.Administer, objComment.AccessMask) OrElse UserManager.CurrentUser.ID.Equals(objComment.CreatedBy) Then
                                If name.Visible Then
                                    Dim commentItem As Comment = CType(objComment, Comment)
                                    ' External user, set veriables
                                    name.Text = commentItem.ExternalName
                                    email.Text = commentItem.ExternalEmail
                                    url.Text = commentItem.ExternalUrl
                                    commentItem = Nothing
                                End If

                                ' Bodies are HTML-encoded on save, so tags are stripped and
                                ' entities decoded to give back the plain text for the text box.
                                txtDescription.Text = Server.HtmlDecode(objComment.Body.StripTags())
                                ' Opens the comment form as the page loads so the loaded text is
                                ' shown ready for editing.
                                Page.ClientScript.RegisterStartupScript(Me.GetType(), "commentshowform", "ShowCommentForm(null);", True)
                                ' Cancel goes to the comment's own anchor on the content page, and
                                ' removing onclick lets the link navigate instead of running
                                ' client code.
                                anchorCancel.HRef = CurrentContentPage.Url & "#" & objComment.ID.ToString()
                                anchorCancel.Attributes.Remove("onclick")
                            End If

                    End If
                End If

            Case "delete"
                ' Delete needs a valid comment ID and a token equal to PageHelper.DeleteToken, the
                ' same value written into the delete link, plus the Administer-or-author rule used
                ' for edit.
                If Integer.TryParse(Request.QueryString("commentid"), intCommentID) AndAlso Request.QueryString("token") = PageHelper.DeleteToken() Then
                    Dim objComment As Content = ContentManager.Get(intCommentID)
                    If objComment IsNot Nothing Then
                        If ContentManager.HasAccess(AccessMask.Administer, objComment.AccessMask) OrElse UserManager.CurrentUser.ID.Equals(objComment.CreatedBy) Then
                            ContentManager.Remove(objComment.ID, True)
                            ' Redirecting to the plain content Url drops the action from the
                            ' address, so a refresh doesn't repeat the delete.
                            Response.Redirect(CurrentContentPage.Url)
                        End If
                    End If
                End If
            Case "like"
                If Integer.TryParse(Request.QueryString("commentid"), intCommentID) Then
                    Dim objComment As Content = ContentManager.Get(intCommentID)
                    If objComment IsNot Nothing Then
                        ' Like works as a toggle: a comment the user already likes is unliked, any
                        ' other is liked.
                        Dim lickedAllready As Boolean = ContentManager.IsLiked(intCommentID)
                        If lickedAllready Then
                            ContentManager.Unlike(objComment.ID)
                        Else
                            ContentManager.Like(objComment.ID)
                        End If

                        ' The "#" plus ID lands on the name anchor that RenderComments writes at
                        ' the start of each byline.
                        Response.Redirect(CurrentContentPage.Url & "#" & objComment.ID.ToString())
                    End If
                End If
        End Select

        menu.Items.Add(addComment)

        ' With no comments only the info panel shows. Otherwise the whole comment tree is built
        ' into one string and put into the comments control.
        If Me.CurrentContentPage.CommentCount = 0 Then
            divCommentInfo.Visible = True
        Else
            divCommentInfo.Visible = False

            Dim commentHtml As New System.Text.StringBuilder
            RenderComments(CurrentContentPage.ID, commentHtml)

            comments.Text = commentHtml.ToString()
        End If
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)

        MyBase.OnLoad(e)

        ' With the captcha on, the session ID is sent reversed in chal. On click, the script
        ' reverses it back into resp, and IsSpam compares resp with the session ID. For a session
        ' ID "abc", chal holds "cba", and the loop from i=3 down takes "a", "b", "c", then an
        ' empty piece, giving "abc".
        If SettingsManager.Get("general.captcha", "0") = "1" Then
            Session("antispam") = True
            Dim str() As Char = Session.SessionID.ToCharArray()
            Array.Reverse(str)
            chal.Value = New String(str)
            scri.Text = "<script type=""text/javascript"">function setResp() { " & _
                "var str1 = document.getElementById('" & Me.chal.ClientID & "').value; " & _
                "var str2 = ''; " & _
                "for (i = str1.length; i >= 0; i--) { str2 += str1.substring(i, i - 1); } " & _
                "document.getElementById('" & Me.resp.ClientID & "').value = str2; }</script>"
            lnkPostComment.OnClientClick = "setResp();"
        End If

        Page.ClientScript.RegisterClientScriptInclude("watermark", ResolveUrl("~/controls/scripts/jquery.watermarkinput.js"))
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Writes one ol for the child comments of contentID and recurses into each comment that has
    ''' replies, so replies nest as inner lists inside their parent's li. Every level appends to the
    ''' same builder.
    ''' </summary>
    Private Sub RenderComments(ByVal contentID As Integer, ByRef commentHtml As System.Text.StringBuilder)

        Dim sortdir As SortDirection

        ' The setting defaults to "1", which lists comments newest first by Created date. Any
        ' other value lists them oldest first.
        If SettingsManager.Get("general.sortcomments", "1") = "1" Then
            sortdir = SortDirection.Descending
        Else
            sortdir = SortDirection.Ascending
        End If

        Dim sortlist As New List(Of SortItem)
        sortlist.Add(New SortItem(SortColumn.Created, sortdir))

        commentHtml.Append("<ol>")

        For Each c As Comment In ContentManager.GetChildren(contentID, ContentType.Comment, 0, 0, 0, sortlist)

            Dim isAdmin As Boolean = ContentManager.HasAccess(AccessMask.Administer, c.AccessMask)
            Dim haseDeletePerm As Boolean = ContentManager.HasAccess(AccessMask.Administer, c.AccessMask)
            Dim strChangedBy As String

            commentHtml.Append("<li>")

            ' For CreatedBy -1 the byline uses ExternalName when one was given, and CreatedName
            ' otherwise.
            If c.CreatedBy <> -1 Then
                strChangedBy = PageHelper.GetChangedBy(c.CreatedBy, c.CreatedName, c.Created)
            Else
                If Not String.IsNullOrEmpty(c.ExternalName) Then
                    strChangedBy = PageHelper.GetChangedBy(c.CreatedBy, c.ExternalName, c.Created)
                Else
                    strChangedBy = PageHelper.GetChangedBy(c.CreatedBy, c.CreatedName, c.Created)
                End If
            End If

            commentHtml.Append("<span class=""byline"">")
            commentHtml.AppendFormat("<a href=""{0}"" name=""{1}"">#.</a>", c.Url, c.ID)

            If c.CreatedBy = -1 AndAlso Not String.IsNullOrEmpty(c.ExternalName) AndAlso Not String.IsNullOrEmpty(CType(c, Comment).ExternalUrl) Then
                Dim url As String = CType(c, Comment).ExternalUrl

                If Not String.IsNullOrEmpty(url) AndAlso Not url.ToLower.StartsWith("http://") AndAlso Not url.ToLower.StartsWith("https://") Then
                    url = "http://" + url
                End If

                commentHtml.AppendFormat(" <a href=""{0}"">{1}</a> {2}", url, CType(c, Comment).ExternalName, PageHelper.GetDateLine(c.Created))
            Else
                commentHtml.AppendFormat(" {0}", strChangedBy)
            End If

            ' Only signed-in users get the like link, which points back to the content page with
            ' action=like for OnInit to toggle.
            If Page.User.Identity.IsAuthenticated Then
                Dim liked As Boolean = ContentManager.IsLiked(c.ID)
                Dim value As Integer = c.Likes
                Dim text As String = Resources.incentive.Like_
                Dim title As String
                Dim cssclass As String

                If liked Then
                    title = Resources.incentive.ClickToUnlike
                Else
                    title = Resources.incentive.ClickToLike
                End If


                If liked Then
                    cssclass = "like liked"
                Else
                    cssclass = "like"
                End If

                ' Text and tooltip follow the count. With 3 likes including the user's own, the
                ' text reads Like_ plus " (3)" and the title uses YouAndXOthersLikeThis with 2.
                ' With 1 like that is the user's own, it uses YouLikeThis. With 3 likes not from
                ' the user, it uses XPeopleLikesThis with 3.
                If value > 0 Then
                    text += " (" & value & ")"

                    If liked AndAlso value > 1 Then
                        title = String.Format(Resources.incentive.YouAndXOthersLikeThis, value - 1) & " " & title
                    ElseIf liked Then
                        title = Resources.incentive.YouLikeThis & " " + title
                    Else
                        title = String.Format(Resources.incentive.XPeopleLikesThis, value) & " " & title
                    End If
                End If

                commentHtml.AppendFormat(" <a href=""{0}?commentid={1}&action=like"" class=""{4}"" title=""{2}"">{3}</a>", CurrentContentPage.Url, c.ID, title, text, cssclass)
            End If

            commentHtml.Append("</span>" & vbCrLf)

            ' Every comment gets a reply link that calls ReplyOnComment with the comment's ID and
            ' the link itself.
            commentHtml.AppendFormat("<a href=""javascript:void(0);"" class=""edit"" onclick=""ReplyOnComment({0}, this);"">{1}</a>" & vbCrLf, c.ID, Resources.incentive.Reply)
            ' The edit link is written only for admins or the author, the same rule OnInit and the
            ' post handler check. #comments brings the browser back to the comment section.
            If isAdmin OrElse UserManager.CurrentUser.ID.Equals(c.CreatedBy) Then
                commentHtml.AppendFormat("<a href=""{0}?commentid={1}&action=edit#comments"" class=""edit"">{2}</a>" & vbCrLf, CurrentContentPage.Url, c.ID, Resources.incentive.Edit)
            End If

            If haseDeletePerm Then
                ' The delete link carries the current DeleteToken, which OnInit compares before
                ' removing. The browser asks for confirmation first.
                commentHtml.AppendFormat("<a href=""{0}?commentid={1}&action=delete&token={4}"" class=""edit"" onclick=""return window.confirm('{2}');"">{3}</a>" & vbCrLf, CurrentContentPage.Url, c.ID, Resources.incentive.DeleteComment, Resources.incentive.Delete, PageHelper.DeleteToken())
            End If

            ' The stored body, encoded on save, is written after URLs in it are turned into links.
            commentHtml.AppendFormat("<p class=""description"">{0}</p>", Helper.StringHelper.ConvertUrlsToLinks(c.Body))
            commentHtml.Append("<div class=""replyarea""></div>")

            ' Recurses only when replies exist, so comments without replies get no empty inner
            ' list.
            If c.CommentCount > 0 Then
                RenderComments(c.ID, commentHtml)
            End If

            commentHtml.Append("</li>")
        Next

        commentHtml.Append("</ol>")
    End Sub

    ''' <summary>
    ''' Posts the comment on the current content, or saves the edited one when the page is in
    ''' edit mode (action=edit) for a comment the user may change. Name, mail and web address are
    ''' kept for users who are not signed in. With the captcha on, a post that fails the check is
    ''' dropped.
    ''' </summary>
    Private Sub lnkPostComment_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lnkPostComment.Click
        If SettingsManager.Get("general.captcha", "0") = "1" AndAlso IsSpam() Then Return
        ' Text made only of whitespace counts as empty, so nothing is saved.
        If String.IsNullOrEmpty(txtDescription.Text.Trim()) Then Return

        Dim objComment As Comment = Nothing
        Dim intCommentID As Integer

        ' In edit mode the target comment is loaded again and the Administer-or-author rule is
        ' rechecked on the postback. A missing comment or a failed check ends the handler without
        ' saving.
        If Request.QueryString("action") = "edit" AndAlso Integer.TryParse(Request.QueryString("commentid"), intCommentID) Then
            objComment = TryCast(ContentManager.Get(intCommentID), Comment)
            If objComment Is Nothing OrElse Not (ContentManager.HasAccess(AccessMask.Administer, objComment.AccessMask) OrElse UserManager.CurrentUser.ID.Equals(objComment.CreatedBy)) Then Return
        End If

        ' With no comment to edit, a new visible comment is created under the current content.
        If objComment Is Nothing Then
            objComment = New Comment()
            objComment.ParentID = CurrentContentPage.ID
            objComment.Visible = True
        End If

        With objComment
            ' Title is the trimmed text passed through the Ellipsis extension with 50. Body keeps
            ' the full text HTML-encoded, which the edit path in OnInit decodes again.
            .Title = txtDescription.Text.Trim().Ellipsis(50)
            .Body = Server.HtmlEncode(txtDescription.Text.Trim())
            If name.Visible Then
                .ExternalName = name.Text
                .ExternalEmail = email.Text
                .ExternalUrl = url.Text
            End If
        End With

        ' An ID of 0 marks a comment not yet stored, so it is inserted, while an existing comment
        ' is updated.
        If objComment.ID = 0 Then
            ContentManager.Insert(objComment, True)
        Else
            ContentManager.Update(objComment, False)
        End If

        ' Returns to the content page at the comment's anchor, which also drops the edit query
        ' values from the address.
        Response.Redirect(CurrentContentPage.Url & "#" & objComment.ID.ToString())
    End Sub

    ''' <summary>
    ''' Returns False only when the session holds the antispam flag set in OnLoad and the posted
    ''' resp value equals the session ID. A missing flag or a mismatch counts as spam.
    ''' </summary>
    Protected Function IsSpam() As Boolean

        If Session("antispam") Is Nothing Then
            Return True
        ElseIf Session.SessionID = Me.resp.Value Then
            Return False
        End If

        Return True
    End Function

#End Region

End Class
End Namespace
