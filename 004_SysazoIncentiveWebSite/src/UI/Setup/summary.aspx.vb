' Final setup step: shows the license key, authentication mode and administrator account, then
' finishes setup when Next is clicked. In Windows mode, Next imports the signed-in domain user if
' missing and grants admin rights. It then writes folder paths into the job manager's exe config,
' stores the "initialized" setting that makes the setup master redirect away, clears a cached
' entry and redirects. Page_Load fills _authentication before the click handlers run on postback,
' and the handlers depend on that order.
Imports System.Configuration
Imports System.Web.Configuration
Imports System.Web

Namespace UI.Setup
Partial Public Class _summary
    Inherits System.Web.UI.Page

    Private _authentication As AuthenticationSection

	Protected Overrides Sub OnInit(ByVal e As EventArgs)
        Dim setupMaster As setup = CType(Me.Master, setup)
        setupMaster.StepName = "summary"
        MyBase.OnInit(e)
	End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Reads the root web.config to find which authentication mode the site is configured for.
        Dim config As System.Configuration.Configuration = WebConfigurationManager.OpenWebConfiguration("~")
        Me._authentication = DirectCast(config.GetSection("system.web/authentication"), AuthenticationSection)

        subtitle.InnerText = Resources.incentive.SummarySubtitle

        summary.InnerHtml = Resources.incentive.LicenseKey & ": " & Logic.LicenseManager.Info.Key & "<br/>"
        summary.InnerHtml &= Resources.incentive.AuthenticationMode & ": "

        Dim adminUser As Model.User
        Dim count As Integer

        If Me._authentication.Mode = AuthenticationMode.Windows Then

            summary.InnerHtml &= Resources.incentive.WindowsAuthentication & "<br/>"
            summary.InnerHtml &= Resources.incentive.ADUsername & ": " & Logic.SettingsManager.Get("adusername") & "<br/>"

            ' On first display, a request without a Windows identity cannot yield an admin
            ' account. Next is therefore hidden and Refresh offered instead. On postback this
            ' check is skipped.
            If (Not (Page.IsPostBack)) AndAlso (Not TypeOf System.Web.HttpContext.Current.User.Identity Is System.Security.Principal.WindowsIdentity) Then
                subtitle.InnerText = Resources.incentive.SummaryErrorSubtitle
                msg.Visible = True
                msg.InnerHtml = Resources.incentive.IISWindowsAuthentication
                btnNext.Visible = False
                btnRefresh.Visible = True
            Else
                summary.InnerHtml &= Resources.incentive.AdminUsername & ": " & System.Web.HttpContext.Current.User.Identity.Name
            End If
        Else
            summary.InnerHtml &= Resources.incentive.FormsAuthentication & "<br/>"

            count = 0

            ' Takes the first admin among users sorted newest-created first; if none is an admin,
            ' no username line is added.
            adminUser = Logic.UserManager.GetUsers(0, 0, count, Model.SortUserColumn.Created, Model.SortDirection.Descending).FirstOrDefault(Function(x As Model.User) x.IsAdmin)

            If (adminUser IsNot Nothing) Then
                summary.InnerHtml &= Resources.incentive.AdminUsername & ": " & adminUser.Username
            End If

        End If


    End Sub

    ''' <summary>
    ''' Redirecting afterwards loads the page as a fresh request rather than a postback, so
    ''' Page_Load repeats the Windows identity check.
    ''' </summary>
    Private Sub refresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRefresh.Click

        'touch web.config and reboot the application
        Dim fileInfo As New IO.FileInfo(Server.MapPath("~/web.config"))
        Dim timestamp As DateTime = DateTime.Now

        fileInfo.CreationTime = timestamp
        fileInfo.LastAccessTime = timestamp
        fileInfo.LastWriteTime = timestamp

        Response.Redirect("~/setup/summary.aspx")

    End Sub

    Private Sub next_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click

        Dim adminUser As Model.User
        Dim username As String

        If Me._authentication.Mode = AuthenticationMode.Windows Then
            ' Without a Windows identity no admin can be assigned, so setup stops here and
            ' "initialized" stays unset.
            If Not (TypeOf User.Identity Is System.Security.Principal.WindowsIdentity) Then
                msg.InnerHtml = "<p>Unable to set administrator account because current user is not authenticated as a Windows user.</p>"
                Exit Sub
            End If

            username = User.Identity.Name
            ' Strips a domain prefix. For "DOMAIN\admin", LastIndexOf returns 6 and Substring(7)
            ' gives "admin". A name without a backslash gives -1, so Substring(0) keeps it whole.
            username = username.Substring(username.LastIndexOf("\") + 1)

            'import user
            adminUser = Logic.UserManager.GetByUsername(username)

            If (adminUser Is Nothing) Then
                adminUser = Logic.UserManager.GetFromAD(username)
                Logic.UserManager.Import(adminUser)
            End If

            'give admin rights
            adminUser = Logic.UserManager.GetByUsername(username)
            If (adminUser IsNot Nothing) Then
                adminUser.IsAdmin = True
                adminUser.Enabled = True
                Logic.UserManager.Update(adminUser, False)
            End If

        End If


        'init incentivejobmanager.exe.config
        Try
            ' MapPath of "~/" ends in a backslash; trimming stores each folder path without a
            ' trailing separator.
            Dim splitChar() As Char = {CChar("\")}
            Dim config As System.Configuration.Configuration = ConfigurationManager.OpenExeConfiguration(Server.MapPath("~/bin/IncentiveJobManager.exe"))

            config.AppSettings.Settings("incentivepath").Value = Server.MapPath("~/").TrimEnd(splitChar)
            config.AppSettings.Settings("appdatalocation").Value = Server.MapPath("~/app_data").TrimEnd(splitChar)
            config.AppSettings.Settings("filelocation").Value = Server.MapPath("~/app_data/files").TrimEnd(splitChar)
            config.Save()
        Catch ex As Exception
            Global.Sysazo.Incentive.Web.UI.Managers.LoggingManager.Log("Failed to update IncentiveJobManager.exe.config", ex)
        End Try

        'complete
        Logic.SettingsManager.Insert("initialized", "1")

        ' Drops the cached "incentiveinit" entry so nothing cached before "initialized" was stored
        ' is reused.
        Cache.Remove("incentiveinit")

        ' Windows-authenticated users continue to the user initialization page; everyone else goes
        ' to the site root.
        If (User.Identity.IsAuthenticated AndAlso TypeOf System.Web.HttpContext.Current.User.Identity Is System.Security.Principal.WindowsIdentity) Then
            Response.Redirect(Me.ResolveUrl("~/pages/inituser.aspx"))
        Else
            Response.Redirect("~/")
        End If

    End Sub

End Class
End Namespace
