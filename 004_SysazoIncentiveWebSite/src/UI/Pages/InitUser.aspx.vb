' Shows a first-visit settings page where a signed-in user picks a language and edits their own
' profile text, then saves both and goes on to search. OnInit loads the user, rejects anyone but
' that same signed-in user, fills the language list and loads the profile into a custom page
' control. btnContinue_Click writes the control's content back into the profile, updates the user,
' stores the chosen language in a cookie and redirects. GetCustomPage finds the editing control,
' and SelectLanguage preselects the list entry.
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.UI.Managers
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Billing
Imports Sysazo.Incentive.Configuration
Imports System.Web.UI

Namespace UI.Pages
Public Class InitUser
    Inherits PageBase

#Region "Fields"

    ''' <summary>
    ''' Set from the "userid" query value; stays 0 when that value is missing or not an integer.
    ''' </summary>
    Private m_intUserID As Integer
    ''' <summary>
    ''' The user whose profile is edited; OnInit throws unless this is the current signed-in user.
    ''' </summary>
    Private m_objUser As User

#End Region

#Region "Control Methods"

    Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
        MyBase.OnPreInit(e)

        Dim objMaster As MasterPageBase = Master
        objMaster.SelectedMenu = "login"
        objMaster.BodyCssClass = "settings nonav"
        objMaster.HelpID = "inituser"
    End Sub

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)

        ' TryParse leaves 0 on failure, so a missing or bad "userid" falls back to the current
        ' user.
        Integer.TryParse(Request.QueryString("userid"), m_intUserID)
        If (m_intUserID <> 0) Then
            m_objUser = UserManager.Get(m_intUserID)
        Else
            m_objUser = UserManager.CurrentUser
        End If

        If m_objUser IsNot Nothing Then
            ' A current-user ID of -1 is refused, and so is any other user's ID; both reach the
            ' exception below.
            If Not UserManager.CurrentUser.ID.Equals(-1) AndAlso m_objUser.ID.Equals(UserManager.CurrentUser.ID) Then

                'Handle languages
                With lstLanguage
                    .DataSource = LoadLanguages()
                    .DataTextField = "Text"
                    .DataValueField = "Value"
                    .DataBind()
                End With

                ' A language saved by an earlier visit takes precedence over the language reported
                ' by GlobalizationManager.
                If (Request.Cookies("language") IsNot Nothing) Then
                    SelectLanguage(Request.Cookies("language").Value)
                Else
                    SelectLanguage(GlobalizationManager.GetLanguageName())
                End If

                ' Returns Nothing if the container holds no usable control; the profile then stays
                ' unloaded.
                Dim objControl As CustomPageBase = GetCustomPage(ctlCustomPageContainer.CustomPageControl)

                If objControl IsNot Nothing Then
                    With objControl
                        .ContentPage = m_objUser.Profile
                        .TextContent = m_objUser.Profile.Body
                        .GetContent()
                    End With
                End If

                ' Leaving here is the only way to skip the "No access" exception.
                Exit Sub
            End If
        End If
        Throw New Exception("No access")
    End Sub

    Private Sub btnContinue_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnContinue.Click
        Dim objPageControl As CustomPageBase
        Dim strMessage = ""

        If m_objUser IsNot Nothing Then
            objPageControl = GetCustomPage(ctlCustomPageContainer.CustomPageControl)
            If objPageControl IsNot Nothing Then
                objPageControl.ContentPage = m_objUser.Profile
                Try
                    ' On a False result the text in strMessage is shown and nothing is saved.
                    If Not GetCustomPage(ctlCustomPageContainer.CustomPageControl).SetContent(strMessage) Then
                        DisplayMessage(strMessage)
                        Exit Sub
                    End If
                Catch ex As Exception
                    ' Exceptions from SetContent are shown as a message rather than failing the
                    ' page, and nothing is saved.
                    DisplayMessage(String.Format(Resources.incentive.TextNotValid, ex.Message))
                    Exit Sub
                End Try
            End If

            If objPageControl IsNot Nothing Then m_objUser.Profile.Body = GetCustomPage(ctlCustomPageContainer.CustomPageControl).TextContent
            UserManager.Update(m_objUser, False)

            'Handle languages
            Response.Cookies("language").Value = GlobalizationManager.GetLanguageName(lstLanguage.SelectedValue)
            ' Valid for one year and set for path "/", so every page of the site can read it.
            Response.Cookies("language").Expires = DateAdd("yyyy", 1, Now())
            Response.Cookies("language").Path = "/"

            Response.Redirect(String.Format("{0}search", IncentiveConfiguration.Current.RootUrl))
        End If
    End Sub

#End Region

#Region "Methods"

    Private Function LoadLanguages() As ListItemCollection
        Dim colLanguages As New ListItemCollection
        For Each objLanguage As LanguageConfiguration In IncentiveConfiguration.Current.Languages
            colLanguages.Add(New ListItem(objLanguage.Name, objLanguage.Code))
        Next
        Return colLanguages
    End Function

    ''' <summary>
    ''' Uses only the first two characters, so "en-US" becomes "en" and matches the item with value
    ''' "en". The selection is cleared first; if no value matches, no item stays selected.
    ''' </summary>
    Private Sub SelectLanguage(ByVal strLanguageID As String)
        If Not String.IsNullOrEmpty(strLanguageID) AndAlso strLanguageID.Length > 2 Then strLanguageID = strLanguageID.Substring(0, 2)

        lstLanguage.SelectedIndex = -1
        For Each objItem As ListItem In lstLanguage.Items
            If objItem.Value = strLanguageID Then
                objItem.Selected = True
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Accepts either the custom page itself or an UpdatePanel whose first template child is one.
    ''' Any failed cast, including an empty panel, returns Nothing.
    ''' </summary>
    Private Function GetCustomPage(ByVal objControl As Control) As CustomPageBase
        Try
            If TypeOf (objControl) Is CustomPageBase Then
                Return objControl
            Else
                Return DirectCast(DirectCast(objControl, UpdatePanel).ContentTemplateContainer.Controls(0), CustomPageBase)
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region

End Class
End Namespace
