' Builds the shared frame for content pages. During Init it loads the header and footer user
' controls, points the stylesheet links at the current theme, adds markup for old IE versions and
' assembles the top navigation menu. The menu depends on SettingsManager switches, PolicyManager
' checks and the SelectedMenu, BodyCssClass, ShowSearch and HelpID values. A content page sets
' these on the master before Init, as the activation page does in its PreInit. A session flag adds
' a timezone script once, and SearchWhat and SearchParent let content pages prefill the search
' box.
Imports System.Text
Imports System.Web
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.UI
Imports Sysazo.Incentive.Web.UI.Managers

Namespace UI.MasterPages
Public Class site
    Inherits MasterPageBase

    Protected WithEvents lnkMainCss As Global.System.Web.UI.HtmlControls.HtmlLink
    Protected WithEvents lnkPrintCss As Global.System.Web.UI.HtmlControls.HtmlLink
    Protected WithEvents litIE As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents lnkContentCss As Global.System.Web.UI.HtmlControls.HtmlLink
    Protected WithEvents body As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents form As Global.Sysazo.Incentive.Web.Site.UI.Controls.Form
    Protected WithEvents ctlSM As Global.AjaxControlToolkit.ToolkitScriptManager
    Protected WithEvents header As Global.System.Web.UI.WebControls.PlaceHolder
    Protected WithEvents divNav As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents topnav As Global.Sysazo.Incentive.Web.Site.UI.Controls.Menu
    Protected WithEvents ctlSearch As Global.Sysazo.Incentive.Web.Site.UI.Controls.SearchForm
    Protected WithEvents ctlTopPH As Global.System.Web.UI.WebControls.ContentPlaceHolder
    Protected WithEvents footer As Global.System.Web.UI.WebControls.PlaceHolder
    Protected WithEvents stat As Global.System.Web.UI.WebControls.Literal

    ''' <summary>
    ''' Gets the script manager on the page.
    ''' </summary>
    ''' <value>The script manager on the page.</value>
    Public ReadOnly Property ScriptManager() As Global.System.Web.UI.ScriptManager
        Get
            ' Exposes the toolkit script manager through its base ScriptManager type.
            Return ctlSM
        End Get
    End Property

#Region " OnInit "

    ''' <summary>
    ''' Raises the <see cref="E:System.Web.UI.Control.Init" /> event.
    ''' </summary>
    ''' <param name="e">An <see cref="T:System.EventArgs" /> object that contains the event data.</param>
    Protected Overrides Sub OnInit(ByVal e As EventArgs)

        ' The base Init runs first. The rest of this method reads BodyCssClass, SelectedMenu,
        ' ShowSearch and HelpID, which must already hold the content page's values by this point.
        MyBase.OnInit(e)

        ' Add header and footer controls
        header.Controls.Add(LoadControl("~/public/includes/header.ascx"))
        footer.Controls.Add(LoadControl("~/public/includes/footer.ascx"))

        ' Check if script to set timezone should be included
        If HttpContext.Current.Session("settimezone") IsNot Nothing Then
            ' Register script that calls webservice to setup default timezone for user
            Page.ClientScript.RegisterClientScriptInclude("settimezone", String.Format("{0}controls/scripts/settimezone.js", PathHelper.RootUrl()))
            ' The flag is removed once the script is registered, so the timezone script is sent
            ' only on the first page rendered after the flag is set.
            HttpContext.Current.Session.Remove("settimezone")
        End If

        ' Prepare theme urls
        lnkMainCss.Href = ThemeManager.GetUrl("incentive.css")
        lnkPrintCss.Href = ThemeManager.GetUrl("print.css")
        lnkContentCss.Href = ThemeManager.GetUrl("content.css")

        ' Only guide IE6 and IE7
        If Request.Browser.Browser.ToLower.Equals("ie") Then

            ' Collects extra head markup for old IE versions. Version 6 gets the ie7.css link,
            ' then the ie6.css link and the suckerfish script on separate lines. Version 7 gets
            ' only the ie7.css link, and version 8 or later adds nothing.
            Dim sb As New StringBuilder

            If Request.Browser.MajorVersion < 8 Then
                sb.AppendFormat("<link href=""{0}"" rel=""stylesheet"" type=""text/css"" media=""screen"" />", ThemeManager.GetUrl("ie7.css"))
            End If

            If Request.Browser.MajorVersion < 7 Then
                sb.AppendLine()
                sb.AppendFormat("<link href=""{0}"" rel=""stylesheet"" type=""text/css"" media=""screen"" />", ThemeManager.GetUrl("ie6.css"))
                sb.AppendLine()
                sb.AppendFormat("<script type=""text/javascript"" src=""{0}""></script>", ResolveUrl("~/controls/scripts/suckerfish.js"))
            End If

            ' The literal is only touched when markup was collected, so for IE 8 and later litIE
            ' keeps whatever text and visibility the markup gives it.
            If sb.Length > 0 Then
                litIE.Text = sb.ToString
                litIE.Visible = True
            End If

        End If

        Page.Header.DataBind()

        ' Set statistic tracking script
        If Not String.IsNullOrEmpty(BodyCssClass) AndAlso _
           BodyCssClass.ToLower.IndexOf("settings") = -1 AndAlso _
           Not String.IsNullOrEmpty(SettingsManager.Get("statistic.script", "")) Then
            ' The tracking script is emitted only when the page has a body class and that class
            ' does not contain "settings" in any case. The activation page's "settings nonav"
            ' therefore gets no tracking script.
            stat.Text = SettingsManager.Get("statistic.script", "")
        End If

        ' Check if nav should be hidden
        If SettingsManager.Get("showtopmenu", "1") = "0" OrElse SelectedMenu = "login" Then
            ' Either condition hides the whole nav and returns early, skipping search, menu items,
            ' More and login links, while the statistic script above is already set. showtopmenu
            ' defaults to "1", so only an explicit "0" hides the menu.
            divNav.Visible = False
            Exit Sub
        End If

        ' Setup search
        ctlSearch.Visible = ShowSearch

        ' Items are appended in a fixed order: start, search, wiki, blog, widgets, feeds,
        ' settings, then More and the login or logout links further down. Each module item needs
        ' its show setting to equal "1" (the default when the setting is missing) and its matching
        ' policy.
        With topnav

            ' Add default items to always show
            .Items.Add(New MenuItem("start", Nothing, Resources.incentive.GoToStartpage, Nothing, PathHelper.RootUrl, ThemeManager.GetUrl("img/flower-l.png")))

            ' Add search
            If SettingsManager.Get("showsearch", "1") = "1" Then
                ' The first argument receives "selected" for the item that matches SelectedMenu.
                ' Search is selected when SelectedMenu is empty, so a page that sets no menu
                ' highlights Search.
                .Items.Add(New MenuItem(IIf(String.IsNullOrEmpty(SelectedMenu), "selected", ""), Resources.incentive.Search, Nothing, Nothing, String.Format("{0}search", PathHelper.RootUrl), Nothing))
            End If

            ' Add wikis
            If SettingsManager.Get("showwiki", "1") = "1" AndAlso PolicyManager.HasPolicy("wiki") Then
                ' Without a start page id the link goes to RootUrl plus "wiki". With id 12 it
                ' becomes RootUrl plus "wiki/12".
                If String.IsNullOrEmpty(SettingsManager.Get("wikistartpageid", "")) Then
                    .Items.Add(New MenuItem(IIf(SelectedMenu = "wiki", "selected", ""), Resources.incentive.WikiCentral, Nothing, Nothing, PathHelper.RootUrl & "wiki", Nothing))
                Else
                    .Items.Add(New MenuItem(IIf(SelectedMenu = "wiki", "selected", ""), Resources.incentive.WikiCentral, Nothing, Nothing, String.Format("{0}wiki/{1}", PathHelper.RootUrl, SettingsManager.Get("wikistartpageid", "")), Nothing))
                End If
            End If

            ' Add blogs
            If SettingsManager.Get("showblog", "1") = "1" AndAlso PolicyManager.HasPolicy("blog") Then
                ' Uses the same start-page rule as the wiki item, with "blog" as the path.
                If String.IsNullOrEmpty(SettingsManager.Get("blogstartpageid", "")) Then
                    .Items.Add(New MenuItem(IIf(SelectedMenu = "blog", "selected", ""), Resources.incentive.BlogSpace, Nothing, Nothing, PathHelper.RootUrl & "blog", Nothing))
                Else
                    .Items.Add(New MenuItem(IIf(SelectedMenu = "blog", "selected", ""), Resources.incentive.BlogSpace, Nothing, Nothing, String.Format("{0}blog/{1}", PathHelper.RootUrl, SettingsManager.Get("blogstartpageid", "")), Nothing))
                End If
            End If

            ' Add widgets
            If SettingsManager.Get("showwidgets", "1") = "1" AndAlso PolicyManager.HasPolicy("widgets") Then
                .Items.Add(New MenuItem(IIf(SelectedMenu = "widgets", "selected", ""), Resources.incentive.Widgets, Nothing, Nothing, String.Format("{0}widgets", PathHelper.RootUrl), Nothing))
            End If

            ' Add feeds
            If SettingsManager.Get("showfeeds", "1") = "1" AndAlso PolicyManager.HasPolicy("feeds") Then
                .Items.Add(New MenuItem(IIf(SelectedMenu = "feeds", "selected", ""), Resources.incentive.Feeds, Nothing, Nothing, String.Format("{0}feeds", PathHelper.RootUrl), Nothing))
            End If

            ' Add settings if user got policies
            If PolicyManager.HasPolicy("settings") AndAlso SettingsManager.Get("showsettings", "1") = "1" Then
                .Items.Add(New MenuItem(IIf(SelectedMenu = "settings", "selected", ""), Resources.incentive.Settings, Nothing, Nothing, PathHelper.RootUrl & "settings", Nothing))
            End If

        End With

        ' Add help to "more"
        If SettingsManager.Get("showmore", "1") = "1" Then

            ' Parent item with a "#" URL. Its child list is filled below, and it is appended to
            ' the menu only after Help is added.
            Dim menuMore As New MenuItem
            With menuMore
                .Items = New List(Of MenuItem)
                .CssClass = "parent"
                .Url = "#"
                .Text = Resources.incentive.More
            End With

            Dim currentUserID As Integer = UserManager.CurrentUser.ID
            ' An ID of -1 counts as no signed-in user, so anonymous visitors get only Help under
            ' More.
            If Not currentUserID.Equals(-1) Then
                If PolicyManager.HasPolicy("setasstartpage") Then
                    ' The current raw URL is URL-encoded into the query string so its own ? and &
                    ' characters survive as one url value.
                    menuMore.Items.Add(New MenuItem(Nothing, Resources.incentive.SetAsStartPage, Resources.incentive.SetAsStartPageDescription, "F", String.Format("{0}pages/setstartpage.aspx?url={1}", PathHelper.RootUrl, Server.UrlEncode(Request.RawUrl)), Nothing))
                End If
                ' Casts Profile to Content to read its Slug, giving a link of RootUrl plus "user/"
                ' plus the slug.
                menuMore.Items.Add(New MenuItem(Nothing, Resources.incentive.ShowUserProfile, Resources.incentive.ShowUserProfileDescription, Nothing, String.Format("{0}user/{1}", PathHelper.RootUrl, CType(UserManager.CurrentUser.Profile, Content).Slug), Nothing))
            End If

            Dim mniHelp As New MenuItem
            With mniHelp
                .Url = "#"
                .Text = Resources.incentive.Help
                .Description = Resources.incentive.DisplayHelpForCurrentPage
                .Hotkey = "h"
                ' Help opens in a new window through script, using the URL that PageHelper
                ' resolves from the HelpID the content page set.
                .ClientClick = String.Format("window.open('{0}');", PageHelper.ResolveHelpUrl(HelpID))
            End With

            menuMore.Items.Add(mniHelp)
            topnav.Items.Add(menuMore)

        End If

        ' Add login/logout
        If Not TypeOf HttpContext.Current.User.Identity Is System.Security.Principal.WindowsIdentity Then
            ' Only non-Windows identities reach this point, so Windows-authenticated requests get
            ' neither a login nor a logout link.
            If HttpContext.Current.User.Identity.IsAuthenticated Then
                topnav.Items.Add(New MenuItem("", Resources.incentive.Logout, Nothing, Nothing, String.Format("{0}logout.aspx", PathHelper.RootUrl), Nothing))
            Else
                topnav.Items.Add(New MenuItem("", Resources.incentive.Login, Nothing, Nothing, String.Format("{0}login.aspx", PathHelper.RootUrl), Nothing))
                ' Unlike the show switches, this setting defaults to "0", so the sign-up link
                ' appears only when user.showsignup is explicitly "1".
                If SettingsManager.Get("user.showsignup", "0") = "1" Then
                    topnav.Items.Add(New MenuItem("", Resources.incentive.SignUpNewAccount, Nothing, Nothing, String.Format("{0}pages/signup.aspx", PathHelper.RootUrl), Nothing))
                End If
            End If
        End If

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets or sets the query to prepopulate the search with.
    ''' </summary>
    ''' <value>Query to prepopulate search query.</value>
    Public Property SearchWhat() As String
        Get
            ' Passes straight through to ctlSearch's What, and nothing is stored on the master
            ' itself.
            Return ctlSearch.What
        End Get
        Set(ByVal value As String)
            ctlSearch.What = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the parent item to search within (only setter available).
    ''' </summary>
    ''' <value>The parent item to search within.</value>
    Public WriteOnly Property SearchParent() As Content
        Set(ByVal value As Content)
            ' Stored only on ctlSearch, and no getter is exposed here.
            ctlSearch.Parentitem = value
        End Set
    End Property

#End Region

End Class
End Namespace
