' Lets a signed-in user edit their own profile, and lets an administrator edit anyone's: the body
' text through an embedded custom page control, a profile image, the preferred language and a
' mobile PIN. OnInit picks the target user from the userid query string, or else the current user,
' checks access and fills every control. btnSave_Click writes the body back through the same
' custom page control, updates the user, stores any upload through SaveImage, sets a language
' cookie and redirects to the profile. activateProxy_Click stores a new PIN both as a profile
' attribute and as a "mobile.<pin>" setting, which OnInit reads back to show the activation
' status. The handlers depend on m_intUserID and m_objUser, which OnInit sets.
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Configuration
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Telerik.Web.UI
Imports System.IO
Imports System.Web

Namespace UI.Pages
Partial Public Class EditUserProfile
    Inherits PageBase

    ''' <summary>
    ''' Set only when the userid query value parses as an integer, so a missing or non-numeric value
    ''' leaves it Nothing. In that case the page edits the current user, and the PIN redirect
    ''' carries an empty userid.
    ''' </summary>
    Private m_intUserID As Nullable(Of Integer)
    ''' <summary>
    ''' The user being edited. It is loaded in OnInit and read by both click handlers.
    ''' </summary>
    Private m_objUser As User

    Protected Overrides Sub OnPreInit(e As EventArgs)
        MyBase.OnPreInit(e)
        ' Master page settings for this view: no menu item is selected, and the settings body
        ' class and the edituserprofile help id are set.
        Dim m As MasterPageBase = Me.Master
        m.SelectedMenu = ""
        m.BodyCssClass = "settings user"
        m.HelpID = "edituserprofile"
    End Sub

    Protected Overrides Sub OnInit(e As EventArgs)
        MyBase.OnInit(e)

        Dim intUserID As Integer
        ' For example, "?userid=42" stores 42, while "?userid=abc" or no parameter stores nothing.
        If Integer.TryParse(Request.QueryString("userid"), intUserID) Then
            m_intUserID = intUserID
        End If

        If m_intUserID.HasValue Then
            m_objUser = UserManager.Get(m_intUserID.Value)
        Else
            m_objUser = UserManager.CurrentUser
        End If

        ' The mobile section is hidden unless a mobile proxy address is configured.
        If SettingsManager.Get("general.mobileproxy", "") = "" Then
            mobile.Visible = False
        End If

        ' Access needs an existing target user. In addition, either a non-anonymous current user
        ' whose ID matches it, or a current user who is an administrator. Any other case reaches
        ' the "No access" exception below.
        If Not m_objUser Is Nothing AndAlso ((Not UserManager.CurrentUser Is UserManager.AnonymousUser AndAlso m_objUser.ID = UserManager.CurrentUser.ID) OrElse UserManager.CurrentUser.IsAdmin) Then
            ContentHelper.SetMetaInformation(Me, Nothing, Resources.incentive.Edit, m_objUser.Profile.Title)

            lnkBack.HRef = m_objUser.Profile.Url

            frmBody.Title = String.Format("{0}", m_objUser.Name)

            If m_objUser.Profile.ProfileImage Is Nothing Then
                imgProfile.ImageUrl = ThemeManager.GetUrl("img/userprofile.gif")
                lblUpload.Text = Resources.incentive.UploadProfileImage
                lblUpload.Description = Resources.incentive.UploadProfileImageDescription
            Else
                ' Building the thumbnail URL can throw, so any failure falls back to the theme's
                ' default profile image.
                Try
                    imgProfile.ImageUrl = m_objUser.Profile.ProfileImage.GetThumbUrl(200, 0)
                Catch ex As Exception
                    imgProfile.ImageUrl = ThemeManager.GetUrl("img/userprofile.gif")
                End Try

                lblUpload.Text = Resources.incentive.ReplaceProfileImage
                lblUpload.Description = Resources.incentive.ReplaceProfileImageDescription
            End If


            ' GetCustomPage returns Nothing when no custom page can be found, and then the body
            ' editor is not filled.
            Dim objCustomPage As CustomPageBase = GetCustomPage(ctlCustomPageContainer.CustomPageControl)
            If objCustomPage IsNot Nothing Then
                With objCustomPage
                    .ContentPage = m_objUser.Profile
                    .TextContent = m_objUser.Profile.Body
                    .GetContent()
                End With
            End If


            ' Fills the language list from the configured languages, with the name as the text and
            ' the code as the value.
            With lstLanguage
                .DataSource = LoadLanguages()
                .DataTextField = "Text"
                .DataValueField = "Value"
                .DataBind()
            End With

            ' A stored PIN puts the mobile section into "generate new" mode and shows the PIN
            ' together with the proxy address.
            If Not String.IsNullOrEmpty(m_objUser.Profile.Attributes("mobilepin")) Then
                activateProxy.Text = Resources.incentive.GenerateNewPincode
                pinCode.Text = m_objUser.Profile.Attributes("mobilepin")
                proxyAddress.Text = SettingsManager.Get("general.mobileproxy", "")

                Dim strSettingKey As String = "mobile." & m_objUser.Profile.Attributes("mobilepin")
                ' Drops the "setting-mobile.<pin>" cache entry before the read, so the status
                ' below reflects the stored value.
                HttpRuntime.Cache.Remove(String.Format("setting-{0}", strSettingKey))

                Dim strSetting As String = SettingsManager.Get(strSettingKey)
                If Not String.IsNullOrEmpty(strSetting) Then
                    Dim arrSetting() As String = strSetting.Split("|".ToCharArray())
                    ' The status is Yes only when the value splits into exactly two parts, the
                    ' "userid|username" written on activation.
                    If arrSetting.Length = 2 Then
                        activatedStatus.Text = Resources.incentive.Yes
                    End If
                End If

                If String.IsNullOrEmpty(activatedStatus.Text) Then
                    activatedStatus.Text = Resources.incentive.No
                End If
            Else
                ' With no PIN, only the activate button of the mobile section stays visible.
                proxyContainer.Visible = False
                pincodeContainer.Visible = False
                statusContainer.Visible = False
            End If

            ' A language cookie from an earlier save wins over the current culture.
            If (Request.Cookies("language") IsNot Nothing) Then
                SelectLanguage(Request.Cookies("language").Value)
            Else
                SelectLanguage(GlobalizationManager.GetLanguageName())
            End If
        Else
            Throw New Exception("No access")
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim strError As String = ""

        If m_objUser IsNot Nothing Then
            Dim objCustomPage As CustomPageBase = GetCustomPage(ctlCustomPageContainer.CustomPageControl)

            If objCustomPage IsNot Nothing Then
                objCustomPage.ContentPage = m_objUser.Profile

                ' SetContent reports validation problems through strError. A False result or an
                ' exception shows a message and leaves before anything is saved.
                Try
                    If Not GetCustomPage(ctlCustomPageContainer.CustomPageControl).SetContent(strError) Then
                        DisplayMessage(strError)
                        Exit Sub
                    End If
                Catch ex As Exception
                    DisplayMessage(String.Format(Resources.incentive.TextNotValid, ex.Message))
                    Exit Sub
                End Try
            End If

            If objCustomPage IsNot Nothing Then
                m_objUser.Profile.Body = GetCustomPage(ctlCustomPageContainer.CustomPageControl).TextContent
            End If

            ' The profile is saved before any image upload is handled.
            UserManager.Update(m_objUser, False)

            ' A missing upload leaves the current image as it is.
            If ctlUpload.UploadedFile IsNot Nothing AndAlso m_objUser.Profile IsNot Nothing Then
                SaveImage(m_objUser.Profile)
            End If

            ' Stores the language name derived from the selected code, for one year, with path "/"
            ' so that the cookie applies across the site.
            Response.Cookies("language").Value = GlobalizationManager.GetLanguageName(lstLanguage.SelectedValue)
            Response.Cookies("language").Expires = DateAdd("yyyy", 1, Now)
            Response.Cookies("language").Path = "/"

            Response.Redirect(String.Format("~/user/{0}", m_objUser.Profile.Slug))
        End If
    End Sub

    ''' <summary>
    ''' Stores the upload as the profile image of ParentPage. If the profile already has an image,
    ''' that file record is updated in place; otherwise a new one is inserted.
    ''' </summary>
    Private Sub SaveImage(ParentPage As Content)
        Dim objUploadedFile As Telerik.Web.UI.UploadedFile = ctlUpload.UploadedFile

        If objUploadedFile IsNot Nothing Then
            ' Uploads whose file name is not a web image are ignored without a message.
            If Not ImageManager.IsWebImage(objUploadedFile.FileName) Then
                Exit Sub
            End If

            ' Saving into a new unique temporary directory keeps files with the same name apart.
            ' UploadedPath then points the content manager at this copy.
            Dim objDirectory As DirectoryInfo = FileManager.CreateUniqueTempDirectory()
            Dim strFullPath As String = Path.Combine(objDirectory.FullName, objUploadedFile.GetName())
            objUploadedFile.SaveAs(strFullPath, True)

            Dim objFile As Sysazo.Incentive.Model.File

            objFile = m_objUser.Profile.ProfileImage

            If objFile IsNot Nothing Then
                ' The old thumbnail is removed before the file record is given the new upload's
                ' data.
                ImageManager.RemoveThumbnail(objFile, 0)

                With objFile
                    .MimeType = objUploadedFile.ContentType
                    .Size = objUploadedFile.ContentLength
                    .UploadedPath = strFullPath
                    .Title = objUploadedFile.GetName()
                End With
                ContentManager.Update(objFile, False)
            Else
                objFile = New Sysazo.Incentive.Model.File
                With objFile
                    .ParentID = ParentPage.ID
                    .Title = objUploadedFile.GetName()
                    .MimeType = objUploadedFile.ContentType
                    .Size = objUploadedFile.ContentLength
                    .UploadedPath = strFullPath
                End With
                ' The "profileimage" attribute marks the new file, whose parent is the profile
                ' content.
                objFile.Attributes("profileimage") = "1"
                ContentManager.Insert(objFile, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Accepts either a custom page control itself or an UpdatePanel whose first child is one. A
    ''' failed cast, or a panel with no children, returns Nothing instead of throwing.
    ''' </summary>
    Private Function GetCustomPage(objControl As System.Web.UI.Control) As CustomPageBase
        Try
            If TypeOf objControl Is CustomPageBase Then
                Return objControl
            Else
                Return CType(objControl, System.Web.UI.UpdatePanel).ContentTemplateContainer.Controls(0)
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function LoadLanguages() As System.Web.UI.WebControls.ListItemCollection
        Dim objReturn As New System.Web.UI.WebControls.ListItemCollection

        For Each objLanguage As LanguageConfiguration In IncentiveConfiguration.Current.Languages
            objReturn.Add(New System.Web.UI.WebControls.ListItem(objLanguage.Name, objLanguage.Code))
        Next

        Return objReturn
    End Function

    Private Sub SelectLanguage(ByVal strLanguageID As String)
        ' Compares only the first two characters. For example, "en-US" becomes "en", which then
        ' matches an item whose value is "en".
        If Not String.IsNullOrEmpty(strLanguageID) AndAlso strLanguageID.Length > 2 Then
            strLanguageID = strLanguageID.Substring(0, 2)
        End If

        ' Clears any previous selection first. If nothing matches, no item stays selected.
        lstLanguage.SelectedIndex = -1

        For Each objItem As System.Web.UI.WebControls.ListItem In lstLanguage.Items
            If objItem.Value = strLanguageID Then
                objItem.Selected = True
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Issues a new PIN for the current user, not for m_objUser. It first removes the mapping of
    ''' the old PIN, then saves the new PIN and maps "mobile.&lt;pin&gt;" to "id|username", which is
    ''' the form OnInit checks.
    ''' </summary>
    Private Sub activateProxy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles activateProxy.Click
        Dim blnUnique As Boolean
        Dim strPin As String

        strPin = UserManager.GeneratePassword(6)

        If UserManager.CurrentUser.Profile.Attributes("mobilepin") IsNot Nothing Then
            SettingsManager.Remove("mobile." & UserManager.CurrentUser.Profile.Attributes("mobilepin"))
        End If

        ' Draws new candidates until one has no existing "mobile.<pin>" setting, so two users
        ' never share a PIN.
        Do Until blnUnique
            strPin = UserManager.GeneratePassword(6)
            Dim m_strPinSetting As String = SettingsManager.Get("mobile." & strPin, "")
            If String.IsNullOrEmpty(m_strPinSetting) Then
                blnUnique = True
            End If
        Loop

        UserManager.CurrentUser.Profile.Attributes("mobilepin") = strPin

        UserManager.Update(UserManager.CurrentUser, False)

        SettingsManager.Insert("mobile." & strPin, UserManager.CurrentUser.ID.ToString() & "|" & UserManager.CurrentUser.Username)

        ' The redirect reloads the page, so OnInit shows the new PIN and its status.
        Response.Redirect(String.Format("~/pages/edituserprofile.aspx?userid={0}", m_intUserID))
    End Sub
End Class
End Namespace
