Imports System.IO
Imports System.Web
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model
Imports Sysazo.Incentive.Web.Site

''' <summary>
''' The site's web services (feedservice.asmx, services/servicehelper.asmx) through their classes,
''' in a request context with an administrator signed in.
''' </summary>
Public Class WebServiceTests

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
        ' The base directory itself serves as the web root here, and no settings files are
        ' written.
        AppDomain.CurrentDomain.SetData(".appPath", AppDomain.CurrentDomain.BaseDirectory)
        AppDomain.CurrentDomain.SetData(".appVPath", "/")
        HttpContext.Current = New HttpContext(New Hosting.SimpleWorkerRequest("default.aspx", "", New StringWriter()))
        Threading.Thread.CurrentThread.CurrentUICulture = Global.System.Globalization.CultureInfo.GetCultureInfo("en-US")
        ' Di is an administrator, so content created by these tests is readable by the services.
        Dim objUser As New User With {.ID = 7101, .Name = "Di", .Username = "di", .IsAdmin = True, .Groups = New List(Of UserGroup)}
        objUser.Identity = New Global.System.Security.Principal.GenericIdentity(objUser.Username)
        HttpContext.Current.User = objUser
    End Sub

    ''' <summary>
    ''' Each item is made visible and allowed every kind of child before it is inserted. The same
    ''' object is returned, and its ID then serves as the next item's parent.
    ''' </summary>
    Private Shared Function Insert(ByVal objContent As Content, ByVal intParentID As Integer?) As Content
        objContent.ParentID = intParentID
        objContent.Visible = True
        objContent.AllowedChildren = ContentType.All
        ContentManager.Insert(objContent, False)
        Return objContent
    End Function

    <Fact>
    Public Sub FeedService_ListsThePackagesItemsAndAnswersNothingForAnUnknownPackage()
        ' A GUID in the title keeps this package, and so its slug, apart from those of earlier
        ' runs sharing the database.
        Dim objPackage As FeedPackage = CType(Insert(New FeedPackage With {.Title = "Service package " & Guid.NewGuid().ToString("N")}, Nothing), FeedPackage)
        ' A GUID in the feed URL keeps each run's feed distinct.
        Dim objFeed As New Feed With {.FeedUrl = "http://example.org/" & Guid.NewGuid().ToString("N"), .Title = "Service feed", .RawXml = "", .Enabled = True,
            .Created = Date.UtcNow, .CreatedBy = -1, .CreatedName = "test", .Modified = Date.UtcNow, .ModifiedBy = -1, .ModifiedName = "test"}
        FeedManager.Insert(objFeed)
        FeedManager.AddToPackage(objPackage.ID, objFeed.ID, "")
        Dim objItem As New FeedItem With {.FeedID = objFeed.ID, .RawXml = "", .ItemUrl = objFeed.FeedUrl & "/1", .Title = "Service story", .Body = "<p>Story &amp; text</p>", .Published = Date.UtcNow.AddHours(-2)}
        FeedManager.Insert(objItem)
        Dim objService As New feedservice()

        ' Ten is the most items the service is asked to return.
        Dim arrItems As String() = objService.GetFeedItems(objPackage.Slug, 10)

        ' Element 0 holds the package title. Element 2 holds the item list markup, whose links
        ' call loadFeed with the item's ID and name the source feed. Element 3 is "1" with one
        ' item.
        Assert.Equal(objPackage.Title, arrItems(0))
        Assert.Contains("loadFeed('" & objItem.ID & "', this)", arrItems(2))
        Assert.Contains("From Service feed", arrItems(2))
        Assert.Equal("1", arrItems(3))
        ' The body comes back as "Story & text": the tags are stripped and "&amp;" is decoded.
        Assert.Equal("Story & text", objService.GetFeedItem(objItem.ID)(2))
        ' An unknown slug gives an array in which every element is Nothing.
        Assert.All(objService.GetFeedItems("no-such-package-" & Guid.NewGuid().ToString("N"), 10), Sub(s) Assert.Null(s))
    End Sub

    <Fact>
    Public Sub ServiceHelper_GetTree_ExpandsThePathToTheCurrentPage()
        Dim objRoot As Content = Insert(New Article With {.Title = "Tree root"}, Nothing)
        Dim objChild As Content = Insert(New Article With {.Title = "Tree child"}, objRoot.ID)
        Dim objLeaf As Content = Insert(New Article With {.Title = "Tree leaf"}, objChild.ID)
        Insert(New Article With {.Title = "Tree other"}, objRoot.ID)

        ' The tree is built from the root, with the path down to the leaf expanded and the leaf
        ' marked as selected.
        Dim strTree As String = New ServiceHelper().GetTree(-1, objRoot.ID, objLeaf.ID)

        Assert.StartsWith("[{""text"": ""Tree root"", ""link"": """ & objRoot.Url & """, ""expanded"": true,""children"": [", strTree)
        Assert.Contains("{""text"": ""Tree child"", ""link"": """ & objChild.Url & """,""expanded"": true,""children"":[{""text"": ""Tree leaf"", ""link"": """ & objLeaf.Url & """,""classes"": ""selected""}]}", strTree)
        ' The sibling "Tree other" is listed too, but as it is off the path it is not expanded.
        Assert.Contains("""Tree other""", strTree)
    End Sub

End Class
