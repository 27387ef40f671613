Imports System.IO
Imports System.Security.Principal
Imports System.Web
Imports System.Web.UI
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Web.UI.Managers

''' <summary>
''' The widget frame of a page in a page request of its own, with a web root that holds widgets.xml
''' and a signed-in user with a profile.
''' </summary>
Public Class WidgetTests

    Private Shared ReadOnly m_strRoot As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"

    ''' <summary>
    ''' As in SiteTests: the tests' own config file is put back in charge after System.Web starts.
    ''' </summary>
    Shared Sub New()
        Dim objField As Reflection.FieldInfo = GetType(System.Configuration.ConfigurationManager).GetField("configSystem", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
        Dim objConfigSystem As Object = objField.GetValue(Nothing)
        Dim objCache As Caching.Cache = HttpRuntime.Cache
        objField.SetValue(Nothing, objConfigSystem)
    End Sub

    Public Sub New()
        Directory.CreateDirectory(m_strRoot & "App_Data/settings")
        AppDomain.CurrentDomain.SetData(".appPath", m_strRoot)
        AppDomain.CurrentDomain.SetData(".appVPath", "/")
        HttpContext.Current = New HttpContext(New Hosting.SimpleWorkerRequest("widgets.aspx", "", New StringWriter()))
        Threading.Thread.CurrentThread.CurrentUICulture = Global.System.Globalization.CultureInfo.GetCultureInfo("en-US")
    End Sub

    ''' <summary>
    ''' An entry that AddWidget stored for the frame's page and tab becomes a stored feed package widget
    ''' with the package's slug; the entry of another page stays pending.
    ''' </summary>
    <Fact>
    Public Sub WidgetFrame_AddsThePendingWidgetsOfItsTabAndClearsThem()
        IO.File.WriteAllText(m_strRoot & "App_Data\settings\widgets.xml", "<widgets><widget id=""feedpackage"" control=""~/public/widgets/feedpackage.ascx"" type=""widgets,search"" enable=""1"">" &
            "<name lang=""en"" description=""Items of a feed package"">Feed package</name></widget></widgets>")
        HttpRuntime.Cache.Remove("incentivewidgets_widgets")
        Dim objUser As New User With {.ID = 7301, .Name = "Wes", .Username = "wes", .IsAdmin = True, .Groups = New List(Of UserGroup)}
        objUser.Identity = New GenericIdentity(objUser.Username)
        HttpContext.Current.User = objUser
        Dim objProfile As New Profile With {.Title = "Wes", .Visible = True, .AllowedChildren = ContentType.Comment Or ContentType.File Or ContentType.Article}
        ContentManager.Insert(objProfile, False)
        objUser.ContentID = objProfile.ID
        Dim objTab As WidgetTab = New WidgetUIManager("widgets").CreateTab("Start", 1, 3, "widgets", objUser.ID, Nothing)
        objProfile.Attributes("addfeed") = String.Format(":widgets,{0},news,addfeedpackage:search,{0},other,addfeedpackage", objTab.ID)
        ContentManager.SetAttributes(objProfile)

        Dim objPage As New Page()
        Dim objForm As New HtmlControls.HtmlForm()
        objPage.Controls.Add(objForm)
        objForm.Controls.Add(New ScriptManager())
        objForm.Controls.Add(New WidgetFrame())
        objPage.ProcessRequest(HttpContext.Current)

        Dim objWidget As Model.Widget = Assert.Single(WidgetManager.GetWidgetsByTab(objTab.ID))
        Assert.Equal("feedpackage", objWidget.WidgetID)
        Assert.Equal("news", objWidget.Configuration("slug"))
        Assert.Equal(String.Format(":search,{0},other,addfeedpackage", objTab.ID), ContentManager.Get(objProfile.ID).Attributes("addfeed"))
    End Sub

End Class
