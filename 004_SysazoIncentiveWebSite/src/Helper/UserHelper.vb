Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper

Namespace Helper
    Public Class UserHelper

        ''' <summary>
        ''' Queues the registration mail to a new user. The text is the setting "user.loginmail", in
        ''' which {name}, {username} and {url} stand for the user's name, username and the site's
        ''' address; "user.mailformat" = "1" sends it as HTML, "notify.sender" is the sender.
        ''' </summary>
        Public Shared Sub SendRegistrationMail(ByVal User As User)
            Dim strBody As String = SettingsManager.Get("user.loginmail", "")
            strBody = strBody.Replace("{name}", User.Name).Replace("{username}", User.Username).Replace("{url}", PathHelper.RootUrl())

            Dim objMail As New MailQueue
            With objMail
                .Sender = SettingsManager.Get("notify.sender", "")
                .Recipient = User.Email
                .Subject = SettingsManager.Get("user.loginmailsubject", "Incentive")
                .Body = strBody
                .Html = SettingsManager.Get("user.mailformat", "1").Equals("1")
            End With

            MailQueueManager.Insert(objMail)
        End Sub

    End Class
End Namespace
