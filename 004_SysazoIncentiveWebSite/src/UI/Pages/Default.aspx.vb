Imports System.Collections.Generic
Imports System.Web
Imports System.Web.Caching
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Web.Site.UI.MasterPages
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.Helper
Imports Sysazo.Incentive.Configuration

Namespace UI.Pages

    Public Partial Class UserPage
        Inherits PageBase

        ''' <summary>
        ''' The user being displayed. It is resolved once per request in OnPreInit and read by
        ''' OnInit, CanEditProfile and both save handlers, which run later in the page lifecycle.
        ''' </summary>
        Private m_objUser As User

        Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)

            MyBase.OnPreInit(e)

            With CType(Master, MasterPageBase)
                .SelectedMenu = "more"
                .BodyCssClass = "user"
                .HelpID = "userprofile"
            End With


            ' A "profileslug" query value selects whose profile is shown. If it is missing, does
            ' not resolve to a Profile, or has no matching user, the page falls back to the
            ' signed-in user below.
            If Not String.IsNullOrEmpty(Request.QueryString("profileslug")) Then

                Dim objProfile As Profile = TryCast(ContentManager.Get(Request.QueryString("profileslug")), Profile)

                If objProfile IsNot Nothing Then

                    m_objUser = UserManager.GetUserFromProfile(objProfile.ID)

                End If

            End If

            If m_objUser Is Nothing Then

                m_objUser = UserManager.CurrentUser

            End If

            ' This is set during PreInit, so the comments control has its content page before any
            ' control Init runs.
            ctlComments.CurrentContentPage = m_objUser.Profile

        End Sub

        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)

            MyBase.OnInit(e)

            ' The whole display block is skipped when no user was resolved, leaving every control
            ' at its markup defaults.
            If m_objUser IsNot Nothing Then

                ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.Profile, m_objUser.Profile.Title)

                ' A 200-pixel thumbnail is used when a profile image exists. If there is no image,
                ' or building the thumbnail URL throws, the theme's default image is used instead.
                If m_objUser.Profile.ProfileImage Is Nothing Then
                    imgProfile.ImageUrl = ThemeManager.GetUrl("img/userprofile.gif")
                Else

                    Try

                        imgProfile.ImageUrl = m_objUser.Profile.ProfileImage.GetThumbUrl(200)

                    Catch ex As Exception

                        imgProfile.ImageUrl = ThemeManager.GetUrl("img/userprofile.gif")

                    End Try

                End If

                lblTitle.Text = m_objUser.Name

                anchorMailto.HRef = String.Format("mailto:{0}", m_objUser.Email)
                anchorMailto.InnerHtml = m_objUser.Email

                lblStatus.Text = m_objUser.Status

                If m_objUser.LastLogin.HasValue Then
                    lblLatestLogin.Text = String.Format(Resources.incentive.LastLoginFormat, PageHelper.GetDateLine(m_objUser.LastLogin.Value))
                End If

                ' The resource format fills {0} with the name, then pairs each search link with a
                ' count. With RootUrl "/" and user ID 42, {1} is "/search/42/post" and {2} is the
                ' user's Blog count. {3} and {4} cover articles, and {5} and {6} cover comments.
                lblDescription.Text = String.Format(Resources.incentive.UserProfileText, _
                                        m_objUser.Name, _
                                        String.Format("{0}search/{1}/post", PathHelper.RootUrl(), m_objUser.ID), _
                                        ContentManager.GetCount(Nothing, m_objUser.ID, Model.ContentType.Blog), _
                                        String.Format("{0}search/{1}/article", PathHelper.RootUrl(), m_objUser.ID), _
                                        ContentManager.GetCount(Nothing, m_objUser.ID, Model.ContentType.article), _
                                        String.Format("{0}search/{1}/comment", PathHelper.RootUrl(), m_objUser.ID), _
                                        ContentManager.GetCount(Nothing, m_objUser.ID, Model.ContentType.comment))

                ' For editors, the read-only status label is swapped for an editable textbox, the
                ' notes editor is shown with the stored "notes" attribute, and an edit link to
                ' this user's profile page is revealed.
                If CanEditProfile() Then

                    pnlStatus.Visible = True
                    lblStatus.Visible = False
                    txtStatus.Text = m_objUser.Status

                    divNotes.Visible = True
                    txtNotes.Content = m_objUser.Profile.Attributes("notes")

                    With anchorEdit
                        .HRef = String.Format("{0}pages/edituserprofile.aspx?userid={1}", IncentiveConfiguration.Current.RootUrl, m_objUser.ID)
                        .Visible = True
                    End With

                End If

                ' Any failure while loading the control, running macros or adding it hides the
                ' body area rather than breaking the page.
                Try

                    Dim objControl As CustomPageBase = CType(LoadControl("~/public/custompage/usercontentpublic.ascx"), CustomPageBase)

                    objControl.IsPreview = True

                    ' Macros run on the profile before its Body is read, so the control receives
                    ' the body as it stands after the run.
                    MacroManager.Run(m_objUser.Profile)
                    objControl.TextContent = m_objUser.Profile.Body

                    divBody.Controls.Add(objControl)

                Catch ex As Exception

                    divBody.Visible = False

                End Try

                ctlTags.LoadTags(m_objUser.Profile)

                ctlLikes.ItemID = m_objUser.Profile.ID

            End If

        End Sub

        ''' <summary>
        ''' Editing is allowed for the profile's own user or for any admin. A current user with ID
        ''' -1 never matches on ID, so that user can edit only as an admin. Example: current user 7
        ''' viewing user 7 gives True, and viewing user 9 without admin rights gives False.
        ''' </summary>
        Private Function CanEditProfile() As Boolean

            Return m_objUser IsNot Nothing AndAlso _
                ((Not UserManager.CurrentUser.ID.Equals(-1) AndAlso (m_objUser.ID = UserManager.CurrentUser.ID)) OrElse UserManager.CurrentUser.IsAdmin)

        End Function

        Private Sub lnkSaveStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSaveStatus.Click

            ' The permission check is repeated here because a postback can raise the click event
            ' whether or not the edit panel was shown.
            If Not CanEditProfile() Then Return

            UserManager.InsertStatus(m_objUser.ID, txtStatus.Text)

            ' The cached entry for this user is dropped so later reads pick up the newly inserted
            ' status.
            PageHelper.ClearUserFromCache(m_objUser.ID)


        End Sub

        Private Sub lnkSaveNote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkSaveNote.Click

            If Not CanEditProfile() Then Return

            m_objUser.Profile.Attributes("notes") = txtNotes.Content

            UserManager.Update(m_objUser, False)

        End Sub

    End Class

    Public Partial Class Warning
        Inherits PageBase

        Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)

            ' This is set before the base PreInit runs, so it is already in place when the base
            ' class handles the request.
            ExcludeAccessCheck = True

            MyBase.OnPreInit(e)

            CType(Master, MasterPageBase).BodyCssClass = "settings"

        End Sub


        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)

            MyBase.OnInit(e)

            Dim strTitle, strDescription As String

            ' The warning code comes from HttpContext.Items, so it must be stored earlier in the
            ' same request. Known codes map to resource texts. Any other code is inserted into the
            ' general description, and a missing code gives the general title with an empty
            ' description.
            If HttpContext.Current.Items("warning") IsNot Nothing Then

                Dim strWarning As String = HttpContext.Current.Items("warning").ToString()

                Select Case strWarning

                    Case "usernotactivated"

                        strTitle = Resources.incentive.AccountNotActivated
                        strDescription = Resources.incentive.AccountNotActivatedDescription

                    Case "adnotaccessible"

                        strTitle = Resources.incentive.ADNotAccessible
                        strDescription = Resources.incentive.ADNotAccessibleDescription

                    Case Else

                        strTitle = Resources.incentive.GeneralWarning
                        strDescription = String.Format(Resources.incentive.GeneralWarningDescription, strWarning)

                End Select

            Else

                strTitle = Resources.incentive.GeneralWarning
                strDescription = ""

            End If

            ctlForm.Title = strTitle
            ctlForm.Description = strDescription

        End Sub

    End Class

End Namespace
