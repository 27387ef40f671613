Imports System.IO
Imports System.Security.Principal
Imports System.Threading
Imports System.Web
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Site
Imports Sysazo.Incentive.Web.Site.Helper
Imports Sysazo.Incentive.Web.Site.UI.Managers

''' <summary>
''' The site's classes outside a page request: a web root of their own that holds the settings
''' files they read, a request context and a signed-in user.
''' </summary>
Public Class SiteTests

    ''' <summary>
    ''' The root always ends in exactly one slash, whether or not the base directory did: "/x/bin/"
    ''' and "/x/bin" both give "/x/bin/", so the paths built below can append straight onto it.
    ''' </summary>
    Private Shared ReadOnly m_strRoot As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"

    ''' <summary>
    ''' Mono's System.Web puts its own configuration system in place when it starts; outside a
    ''' hosted site that one finds no application configuration, so the tests' own config file
    ''' (connection string, incentive section) is put back in charge.
    ''' </summary>
    Shared Sub New()
        ' The field is read before HttpRuntime.Cache is touched on the next line. Touching the
        ' cache starts System.Web, which replaces the field, so saving it afterwards would save
        ' Mono's replacement instead.
        Dim objField As Reflection.FieldInfo = GetType(System.Configuration.ConfigurationManager).GetField("configSystem", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
        Dim objConfigSystem As Object = objField.GetValue(Nothing)
        Dim objCache As Caching.Cache = HttpRuntime.Cache
        objField.SetValue(Nothing, objConfigSystem)
    End Sub

    ''' <summary>
    ''' Each test gets a fresh web root, request context, empty manager caches and a signed-in user.
    ''' The tests therefore do not depend on what ran before them.
    ''' </summary>
    Public Sub New()
        ' The settings folder must exist before WriteSettingsFile writes into it. CreateDirectory
        ' leaves an existing folder as it is.
        Directory.CreateDirectory(m_strRoot & "App_Data/settings")
        ' These two AppDomain entries are where ASP.NET takes the application's physical and
        ' virtual paths from. They make the site resolve "~/" and App_Data under m_strRoot.
        AppDomain.CurrentDomain.SetData(".appPath", m_strRoot)
        AppDomain.CurrentDomain.SetData(".appVPath", "/")
        ' A new context per test, so no request state or user carries over from an earlier test.
        HttpContext.Current = New HttpContext(New Hosting.SimpleWorkerRequest("default.aspx", "", New StringWriter()))
        ' These cache entries hold what earlier tests loaded. Without removing them, a manager
        ' would serve a previous test's settings instead of reading the file the current test
        ' writes.
        For Each strKey As String In New String() {"incentivepolicies", "incentivetemplates", "incentivecustompage", "usercache"}
            HttpRuntime.Cache.Remove(strKey)
        Next
        ' The settings files are written with lang="en" names, and the date lines are compared
        ' with English text. Both need the UI culture fixed to en-US.
        Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo("en-US")
        ' Ann belongs to no group. Tests that need groups or admin rights sign in another user.
        SignIn(New User With {.ID = 7001, .Name = "Ann", .Username = "ann", .Groups = New List(Of UserGroup)})
    End Sub

    ''' <summary>
    ''' Written under the same name the site reads (web root &amp; "App_Data\settings\...").
    ''' </summary>
    Private Shared Sub WriteSettingsFile(ByVal Name As String, ByVal Xml As String)
        ' WriteAllText replaces any earlier file of the same name. This lets a test swap a
        ' settings file partway through, as the custom page test does.
        System.IO.File.WriteAllText(m_strRoot & "App_Data\settings\" & Name, Xml)
    End Sub

    Private Shared Sub SignIn(ByVal User As User)
        ' The identity is set before the user goes into the context, so the context's user carries
        ' a named identity.
        User.Identity = New GenericIdentity(User.Username)
        HttpContext.Current.User = User
    End Sub

    <Fact>
    Public Sub PolicyManager_GrantsDefaultPoliciesAndThoseOfTheUsersGroups()
        ' The three policies cover each case: wiki is enabled and default, feeds is enabled but
        ' not default, and blog is default but disabled.
        WriteSettingsFile("policies.xml", "<policies>" &
            "<policy id=""wiki"" enable=""1"" default=""1""><name lang=""en"" description=""Use the wiki"">Wiki</name></policy>" &
            "<policy id=""feeds"" enable=""1""><name lang=""en"" description=""Read feeds"">Feeds</name></policy>" &
            "<policy id=""blog"" enable=""0"" default=""1""><name lang=""en"" description=""Blog"">Blog</name></policy>" &
            "</policies>")
        SignIn(New User With {.ID = 7001, .Username = "ann", .Groups = New List(Of UserGroup) From {New UserGroup With {.ID = 7002}}})
        ' Grants feeds to group 7002 through the "policy.usergroup.<group ID>" setting. Ann is a
        ' member of that group.
        SettingsManager.Insert("policy.usergroup.7002", "feeds")

        Dim objManager As New PolicyManager()

        ' Wiki is granted as a default. Feeds is granted only through the group. Blog is refused
        ' despite default="1", because enable="0".
        Assert.True(objManager.HasPolicy("wiki"))
        Assert.True(objManager.HasPolicy("feeds"))
        Assert.False(objManager.HasPolicy("blog"))
        Assert.Equal("Use the wiki", objManager.GetDescription("wiki"))
    End Sub

    <Fact>
    Public Sub BlogTemplateManager_TakesTheBlogsTemplateOrFallsBackToTheDefault()
        WriteSettingsFile("blogtemplates.xml", "<templates>" &
            "<item id=""plain"" enabled=""1"" default=""1""><name lang=""en"" description=""Plain"">Plain</name></item>" &
            "<item id=""dark"" enabled=""1""><name lang=""en"" description=""Dark colours"">Dark</name></item>" &
            "<item id=""old"" enabled=""0""><name lang=""en"" description=""Old"">Old</name></item>" &
            "</templates>")
        Dim objManager As New BlogTemplateManager()
        Dim objBlog As New Blog()

        ' A blog picks its template through the "blog.template" attribute.
        objBlog.Attributes("blog.template") = "dark"
        Assert.Equal("dark", objManager.GetTemplate(objBlog).ID)
        ' "old" exists but is disabled, so the manager falls back to the default template,
        ' "plain".
        objBlog.Attributes("blog.template") = "old"
        Assert.Equal("plain", objManager.GetTemplate(objBlog).ID)
        Assert.Equal("Dark", objManager.GetName("dark"))
    End Sub

    <Fact>
    Public Sub CustomPageManager_OffersTheTemplatesTheContentAllows()
        WriteSettingsFile("custompage.xml", "<pages>" &
            "<page id=""person"" enable=""1"" control=""person.ascx"" type=""wiki""><name lang=""en"" description=""A person"">Person</name></page>" &
            "<page id=""project"" enable=""1"" control=""project.ascx"" type=""wiki""><name lang=""en"" description=""A project"">Project</name></page>" &
            "<page id=""off"" enable=""0"" control=""off.ascx""><name lang=""en"">Off</name></page>" &
            "</pages>")
        Dim objManager As New CustomPageManager()
        ' "project" is both allowed and enabled. "off" is allowed but disabled, and "person" is
        ' enabled but not allowed, so one template is left.
        Dim objArticle As New Article With {.AllowedTemplates = New List(Of String) From {"project", "off"}}

        Dim colTemplates As IList(Of CustomPageManager.CustomPageDefinitionItem) = objManager.GetTemplates(objArticle)

        Assert.Equal(1, colTemplates.Count)
        Assert.Equal("project.ascx", colTemplates(0).Control)
        ' GetName still answers for "person", even though it was not offered to this article.
        Assert.Equal("Person", objManager.GetName("person"))

        ' A file that does not load (here cut off after its first page) offers no templates.
        WriteSettingsFile("custompage.xml", "<pages><page id=""project"" enable=""1"" control=""project.ascx""><name lang=""en"">Project</name></page>")
        ' Dropping the cached definitions makes the next manager read the truncated file.
        HttpRuntime.Cache.Remove("incentivecustompage")
        Assert.Empty(New CustomPageManager().GetTemplates(objArticle))
    End Sub

    <Fact>
    Public Sub PageHelper_WritesDatesAndBylinesRelativeToNow()
        ' PageHelper is given Nothing. The date and byline methods tested here run without it.
        Dim objHelper As New PageHelper(Nothing)

        Assert.Equal("5 minutes ago", objHelper.GetDateLine(Date.UtcNow.AddMinutes(-5)))
        ' One day back reads "Yesterday", not "24 hours ago" or "1 day ago".
        Assert.Equal("Yesterday", objHelper.GetDateLine(Date.UtcNow.AddDays(-1)))
        ' CreatedBy -1 with CreatedName "Bo": the byline takes its text from CreatedName.
        Dim objArticle As New Article With {.CreatedBy = -1, .CreatedName = "Bo", .Created = Date.UtcNow.AddMinutes(-1)}
        Assert.Equal("by Bo 1 minute ago", objHelper.GetByline(objArticle, ChangeItemType.CreatedBy))
        objArticle.CreatedName = "Bo <Admin>"
        ' The name is HTML-encoded in the byline, so "<Admin>" comes out as "&lt;Admin&gt;".
        Assert.Equal("by Bo &lt;Admin&gt; 1 minute ago", objHelper.GetByline(objArticle, ChangeItemType.CreatedBy))
    End Sub

    <Fact>
    Public Sub WorkingCopyHelper_KeepsADraftInTheUsersProfileUntilRemoved()
        ' An administrator (who reads every item) with a profile made as UserManager makes one.
        Dim objUser As New User With {.ID = 7003, .Name = "Cy", .Username = "cy", .IsAdmin = True, .Groups = New List(Of UserGroup)}
        SignIn(objUser)
        ' The draft is kept in the user's profile content. The profile is built as UserManager
        ' builds one and linked through ContentID before the helper is made.
        Dim objProfile As New Profile With {.Title = "Cy", .Visible = True, .AllowedChildren = ContentType.Comment Or ContentType.File Or ContentType.Article}
        ContentManager.Insert(objProfile, False)
        objUser.ContentID = objProfile.ID
        Dim objPage As New Article With {.ID = 7004, .Body = "<p>old</p>"}
        Dim objHelper As New WorkingCopyHelper(objPage, objUser)

        ' Saving a second time further down replaces this draft rather than adding a second one,
        ' since Get then returns the new body.
        objHelper.Save(New WorkingCopyItem("Page", "a change", "<p>new</p>", "1"), False)

        Dim objDraft As WorkingCopyItem = objHelper.Get()
        Assert.Equal("<p>new</p>", objDraft.Body)
        Assert.Equal("a change", objDraft.Description)
        ' A script wrapped in CDATA markers holds "]]>", which one CDATA section cannot.
        Dim strScript As String = "<script>//<![CDATA[" & vbLf & "go();//]]></script>"
        objHelper.Save(New WorkingCopyItem("Page", "a change", strScript, "1"), False)
        Assert.Equal(strScript, objHelper.Get().Body)
        objHelper.Remove()
        ' Once the draft is removed, Get returns Nothing rather than an empty item.
        Assert.Null(objHelper.Get())
    End Sub

    ''' <summary>
    ''' Global.asax's route table, run as on a request: the addresses the pages build reach the
    ''' page and the list they name (compare, browse blogs, blog paging, a user's content, the wiki
    ''' and feeds menu, advanced search's filters and dates).
    ''' </summary>
    <Theory>
    <InlineData("wiki/start/compare/2/1", "pages/revisioncompare.aspx?id=start&revisionleft=2&revisionright=1")>
    <InlineData("browseblogs?q=cats", "pages/searchresult.aspx?parent=all&filter=B&q=cats")>
    <InlineData("blog/diary/3", "pages/blogpage.aspx?id=diary&pageindex=3")>
    <InlineData("blog/diary/202401/1", "pages/blogpage.aspx?id=diary&month=202401&pageindex=1")>
    <InlineData("blog/diary/2024/1", "pages/blogpage.aspx?id=diary&year=2024&pageindex=1")>
    <InlineData("blog/diary", "pages/blogpage.aspx?id=diary")>
    <InlineData("search/7/post", "pages/searchresult.aspx?userid=7&type=post")>
    <InlineData("wiki", "pages/searchresult.aspx?parent=wiki")>
    <InlineData("feeds", "pages/searchresult.aspx?type=feed")>
    <InlineData("search/all/AB?q=x", "pages/searchresult.aspx?parent=all&filter=AB&q=x")>
    <InlineData("search/wiki/AC/1-m?q=x", "pages/searchresult.aspx?parent=wiki&filter=AC&fromdate=1-m&q=x")>
    <InlineData("search/all/7-d?q=x", "pages/searchresult.aspx?parent=all&fromdate=7-d&q=x")>
    Public Sub Routes_LeadEachAddressToItsPage(ByVal Url As String, ByVal Target As String)
        ' The appended "?" means a second part always exists. For example, "wiki" gives {"wiki",
        ' ""}, and "browseblogs?q=cats" gives {"browseblogs", "q=cats", ""}.
        Dim arrParts() As String = (Url & "?").Split("?"c)
        Dim objApplication As New Global_asax()
        Dim objContext As New HttpContext(New Hosting.SimpleWorkerRequest("default.aspx", arrParts(1), New StringWriter()))
        ' The whole address as the site's host hands it over (no path info).
        objContext.RewritePath("~/" & arrParts(0), "", arrParts(1))
        ' Application_BeginRequest reads the request through the application, so the application's
        ' private context field is pointed at this test's context.
        GetType(HttpApplication).GetField("context", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(objApplication, objContext)
        ' Mono's HttpApplication hands out its Request only once an application factory has started it.
        Dim objFactory As Reflection.FieldInfo = GetType(HttpApplication).Assembly.GetType("System.Web.HttpApplicationFactory").GetField("theFactory", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
        Dim objOldFactory As Object = objFactory.GetValue(Nothing)
        ' A fresh factory takes the place of the current one, with app_start_needed cleared so it
        ' counts as already started. The old factory is restored in Finally, even if the handler
        ' throws.
        objFactory.SetValue(Nothing, Activator.CreateInstance(objFactory.FieldType, True))
        objFactory.FieldType.GetField("app_start_needed", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(objFactory.GetValue(Nothing), False)
        Try
            GetType(Global_asax).GetMethod("Application_BeginRequest", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(objApplication, New Object() {objApplication, EventArgs.Empty})
        Finally
            objFactory.SetValue(Nothing, objOldFactory)
        End Try

        ' FilePath starts with "/", which Substring(1) drops. The rewritten query string then has
        ' to match the target's keys in the same order.
        Assert.Equal(Target, objContext.Request.FilePath.Substring(1) & "?" & objContext.Request.QueryString.ToString())
    End Sub

    ''' <summary>
    ''' The entries that AddWidget stored for the frame's page and tab become stored widgets (a feed
    ''' package, a blog) with the content's slug; the entry of another page stays pending.
    ''' </summary>
    <Fact>
    Public Sub WidgetFrame_AddsThePendingWidgetsOfItsTabAndClearsThem()
        ' Widgets.aspx is the page whose pending entries the frame should pick up.
        HttpContext.Current = New HttpContext(New Hosting.SimpleWorkerRequest("widgets.aspx", "", New StringWriter()))
        WriteSettingsFile("widgets.xml", "<widgets><widget id=""feedpackage"" control=""~/public/widgets/feedpackage.ascx"" type=""widgets,search"" enable=""1"">" &
            "<name lang=""en"" description=""Items of a feed package"">Feed package</name></widget>" &
            "<widget id=""blog"" control=""~/public/widgets/blog.ascx"" type=""widgets,search"" enable=""1""><name lang=""en"" description=""Posts of a blog"">Blog</name></widget></widgets>")
        ' Removing the cached widget definitions makes the frame read the widgets.xml just
        ' written.
        HttpRuntime.Cache.Remove("incentivewidgets_widgets")
        Dim objUser As New User With {.ID = 7301, .Name = "Wes", .Username = "wes", .IsAdmin = True, .Groups = New List(Of UserGroup)}
        SignIn(objUser)
        Dim objProfile As New Profile With {.Title = "Wes", .Visible = True, .AllowedChildren = ContentType.Comment Or ContentType.File Or ContentType.Article}
        ContentManager.Insert(objProfile, False)
        objUser.ContentID = objProfile.ID
        Dim objTab As WidgetTab = New Global.Sysazo.Incentive.Web.UI.Managers.WidgetUIManager("widgets").CreateTab("Start", 1, 3, "widgets", objUser.ID, Nothing)
        ' Each entry follows a ":" and reads page,tab ID,slug,action. Two entries are for
        ' "widgets" on this tab (news as a feed package, diary as a blog), and one is for the
        ' "search" page.
        objProfile.Attributes("addfeed") = String.Format(":widgets,{0},news,addfeedpackage:search,{0},other,addfeedpackage:widgets,{0},diary,addblog", objTab.ID)
        ' The frame reads the entries from the stored profile, so the attribute is saved before
        ' the page runs.
        ContentManager.SetAttributes(objProfile)

        Dim objPage As New Global.System.Web.UI.Page()
        Dim objForm As New Global.System.Web.UI.HtmlControls.HtmlForm()
        objPage.Controls.Add(objForm)
        ' The ScriptManager is added ahead of the WidgetFrame in the form, as the frame is given
        ' its page.
        objForm.Controls.Add(New Global.System.Web.UI.ScriptManager())
        objForm.Controls.Add(New Global.Sysazo.Incentive.Web.Site.UI.Controls.WidgetFrame())
        ' ProcessRequest runs the whole page lifecycle with the frame inside it. That is where the
        ' pending entries are turned into widgets.
        objPage.ProcessRequest(HttpContext.Current)

        ' Sorting by WidgetID fixes the order: "blog" comes before "feedpackage".
        Dim colWidgets As List(Of Model.Widget) = WidgetManager.GetWidgetsByTab(objTab.ID).OrderBy(Function(w) w.WidgetID).ToList()
        Assert.Equal(2, colWidgets.Count)
        Assert.Equal("blog", colWidgets(0).WidgetID)
        Assert.Equal("diary", colWidgets(0).Configuration("slug"))
        Assert.Equal("feedpackage", colWidgets(1).WidgetID)
        Assert.Equal("news", colWidgets(1).Configuration("slug"))
        ' Only the search page's entry is left in the stored attribute, still with its leading
        ' ":".
        Assert.Equal(String.Format(":search,{0},other,addfeedpackage", objTab.ID), ContentManager.Get(objProfile.ID).Attributes("addfeed"))
    End Sub

End Class
