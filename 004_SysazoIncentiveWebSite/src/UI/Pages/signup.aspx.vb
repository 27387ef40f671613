' Lets a visitor create a forms account when the user.showsignup setting allows it. The page then
' either signs the new user in or shows a confirmation and sends them to login. Settings decide
' whether new accounts start enabled, which groups they join and whether a registration mail goes
' out.
Imports Sysazo.Incentive
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.Site.Resources
Imports System.Collections.Generic
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.Site.UI.MasterPages
Imports System.Web

Namespace UI.Pages
	Public Class SignupPage
		Inherits PageBase

		Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
			' Set before MyBase.OnPreInit so the flag is in place when the base handler runs.
			Me.ExcludeAccessCheck = True

			MyBase.OnPreInit(e)

			Dim master As MasterPageBase = Me.Master
			master.SelectedMenu = "login"
			master.BodyCssClass = "settings nonav"
			master.HelpID = "signup"
		End Sub

		Protected Overrides Sub OnInit(e As System.EventArgs)

			MyBase.OnInit(e)

			' AndAlso binds tighter than OrElse, so access fails when signup is off (default "0")
			' or when the user is Windows-authenticated.
			If Logic.SettingsManager.Get("user.showsignup", "0") = "0" OrElse User.Identity.IsAuthenticated AndAlso TypeOf HttpContext.Current.User.Identity Is System.Security.Principal.WindowsIdentity Then
				Throw New ApplicationException("No access")
			End If

			btnCancel.HRef = String.Format("{0}login.aspx", PathHelper.RootUrl())
		End Sub

		Private Sub btnRegister_Click(sender As Object, e As System.EventArgs) Handles btnRegister.Click
			If Not Me.ValidatePage(False, txtFullName, txtUserName, txtNewPassword, txtEmail) Then Exit Sub

			If Not txtNewPassword.Text = txtRepeatPassword.Text Then
				Me.DisplayMessage(Resources.incentive.PasswordMismatch)
				Exit Sub
			End If

			' Any existing user with that username stops registration, so duplicates are rejected
			' here.
			Dim user As User = Logic.UserManager.GetByUsername(txtUserName.Text)

			If user IsNot Nothing Then
				Me.DisplayMessage(Resources.incentive.UserNameExists)
				Exit Sub
			End If

			user = New User() With {
				.Name = txtFullName.Text,
				.Username = txtUserName.Text,
				.Email = txtEmail.Text,
				.Enabled = Logic.SettingsManager.Get("user.enablenewusers", "1").Equals("1")
			}

			user.Groups = GetDefaultGroups(Logic.SettingsManager.Get("user.defaultgroups", ""))


			Logic.UserManager.Insert(user)
			' SetPassword takes user.ID, so it follows Insert.
			Logic.UserManager.SetPassword(user.ID, txtNewPassword.Text)

			If Logic.SettingsManager.Get("user.sendnotification", "1").Equals("1") AndAlso Not String.IsNullOrEmpty(Logic.SettingsManager.Get("user.loginmail", "")) Then
				Helper.UserHelper.SendRegistrationMail(user)
			End If

			' Only enabled accounts are signed in; disabled ones get the confirmation and a
			' client-side redirect to login.aspx.
			If user.Enabled Then
				FormsAuthentication.RedirectFromLoginPage(user.Username, False)
			Else
				DisplayMessage(Resources.incentive.SignupConfirmation, False)
				ScriptManager.RegisterClientScriptBlock(Me.Page, Me.GetType, "redirect", "window.location.href = '" & PathHelper.RootUrl() & "login.aspx';", True)
			End If
		End Sub

		Private Function GetDefaultGroups(strDefaultGroups As String) As IList(Of UserGroup)
			Dim l As New List(Of UserGroup)

			' From "3,,x,7" only 3 and 7 are parsed; empty and non-numeric entries are dropped, as
			' are ids with no group.
			For Each strID As String In strDefaultGroups.Split(",".ToArray(), StringSplitOptions.RemoveEmptyEntries)
				Dim i As Integer
				If integer.TryParse(strID, i) Then
					Dim g As UserGroup = Logic.UserManager.GetUserGroup(i)
					If g IsNot Nothing Then
						l.Add(g)
					End If
				End If
			Next

			Return l
		End Function

	End Class
End Namespace
