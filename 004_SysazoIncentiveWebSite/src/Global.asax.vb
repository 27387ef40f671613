Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.Caching
Imports Sysazo.Incentive.Logic

''' <summary>
''' The application class of Global.asax: sets the startup flag, maps the friendly URLs to their
''' pages and handlers, and makes the signed-in forms user the current Model.User.
''' </summary>
Public Class Global_asax
    Inherits HttpApplication

    ''' <summary>
    ''' Friendly URL patterns (matched against the path below the root plus the query string) and
    ''' their targets; the first match wins and the request's own query string is appended.
    ''' </summary>
    Private Shared ReadOnly m_arrRoutes As String(,) = { _
        {"^search/?$", "pages/search.aspx"}, _
        {"^search/rss/(wiki|blog)/?(\?|$)", "rss.ashx?action=$1&target=search"}, _
        {"^search/rss/file/?(\?|$)", "rss.ashx?action=files&target=search"}, _
        {"^search/rss/([^/?]+)/?(\?|$)", "rss.ashx?action=all&target=search&deep=1&id=$1"}, _
        {"^search/rss/?(\?|$)", "rss.ashx?action=all&target=search"}, _
        {"^search/?(\?|$)", "pages/searchresult.aspx"}, _
        {"^search/([0-9]+)/(post|article|comment)/?(\?|$)", "pages/searchresult.aspx?userid=$1&type=$2"}, _
        {"^search/([^/?]+)/([^/?]+)/([0-9]+-[dm])/?(\?|$)", "pages/searchresult.aspx?parent=$1&filter=$2&fromdate=$3"}, _
        {"^search/([^/?]+)/([0-9]+-[dm])/?(\?|$)", "pages/searchresult.aspx?parent=$1&fromdate=$2"}, _
        {"^search/([^/?]+)/(wiki|blog|feed|user)/([^/?]*)/?(\?|$)", "pages/searchresult.aspx?parent=$1&type=$2&filter=$3"}, _
        {"^search/([^/?]+)/([^/?]+)/?(\?|$)", "pages/searchresult.aspx?parent=$1&filter=$2"}, _
        {"^search/([^/?]+)/?(\?|$)", "pages/searchresult.aspx?parent=$1"}, _
        {"^(wiki|blog|feed|user)/tag/([^/?]+)/?(\?|$)", "pages/searchresult.aspx?type=$1&tag=$2"}, _
        {"^tag/([^/?]+)/([^/?]+)/?(\?|$)", "pages/searchresult.aspx?parent=$1&tag=$2"}, _
        {"^tag/([^/?]+)/?(\?|$)", "pages/searchresult.aspx?tag=$1"}, _
        {"^wiki/([^/?]+)/info/rss/?(\?|$)", "rss.ashx?action=revisions&id=$1"}, _
        {"^wiki/([^/?]+)/info/([0-9]+)/?(\?|$)", "pages/revision.aspx?id=$1&revisionid=$2"}, _
        {"^wiki/([^/?]+)/info/?(\?|$)", "pages/info.aspx?id=$1"}, _
        {"^wiki/([^/?]+)/compare/([0-9]+)/([0-9]+)/?(\?|$)", "pages/revisioncompare.aspx?id=$1&revisionleft=$2&revisionright=$3"}, _
        {"^(wiki|post)/([^/?]+)/comments/rss/?(\?|$)", "rss.ashx?action=comments&target=$1&id=$2"}, _
        {"^blog/rss/?(\?|$)", "rss.ashx?action=blog&target=blog"}, _
        {"^blog/comments/rss/?(\?|$)", "rss.ashx?action=comments&target=blog"}, _
        {"^wiki/([^/?]+)/rss/?(\?|$)", "rss.ashx?action=wiki&id=$1"}, _
        {"^blog/([^/?]+)/rss/?(\?|$)", "rss.ashx?action=blog&target=blog&id=$1"}, _
        {"^feed/([^/?]+)/rss/?(\?|$)", "rss.ashx?action=feeds&id=$1"}, _
        {"^wiki/([^/?]+)/?(\?|$)", "pages/wikipage.aspx?id=$1"}, _
        {"^blog/([^/?]+)/([0-9]{6})/([0-9]+)/?(\?|$)", "pages/blogpage.aspx?id=$1&month=$2&pageindex=$3"}, _
        {"^blog/([^/?]+)/([0-9]{4})/([0-9]+)/?(\?|$)", "pages/blogpage.aspx?id=$1&year=$2&pageindex=$3"}, _
        {"^blog/([^/?]+)/([0-9]+)/?(\?|$)", "pages/blogpage.aspx?id=$1&pageindex=$2"}, _
        {"^blog/([^/?]+)/?(\?|$)", "pages/blogpage.aspx?id=$1"}, _
        {"^post/([^/?]+)/?(\?|$)", "pages/blogpost.aspx?id=$1"}, _
        {"^feed/([^/?]+)/?(\?|$)", "pages/feedpage.aspx?id=$1"}, _
        {"^user/([^/?]+)/?(\?|$)", "pages/default.aspx?profileslug=$1"}, _
        {"^user/?(\?|$)", "pages/default.aspx"}, _
        {"^file/([^/?]+)/?(\?|$)", "file.ashx?slug=$1"}, _
        {"^wiki/?(\?|$)", "pages/searchresult.aspx?parent=wiki"}, _
        {"^blog/?(\?|$)", "pages/blogstart.aspx"}, _
        {"^browseblogs/?(\?|$)", "pages/searchresult.aspx?parent=all&filter=B"}, _
        {"^feeds/?(\?|$)", "pages/searchresult.aspx?type=feed"}, _
        {"^widgets/?(\?|$)", "pages/widgets.aspx"}, _
        {"^settings/?(\?|$)", "pages/settings.aspx"}}

    ''' <summary>
    ''' NotRemovable priority and no expiration keep the flag in the cache until something removes
    ''' it, so cache scavenging under memory pressure does not drop it.
    ''' </summary>
    Protected Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' PageBase runs its startup tasks on the first request that finds this flag.
        HttpRuntime.Cache.Insert("incentivefirstround", "true", Nothing, Cache.NoAbsoluteExpiration, Cache.NoSlidingExpiration, CacheItemPriority.NotRemovable, Nothing)
    End Sub

    ''' <summary>
    ''' Rewrites a friendly URL to its real page or handler before the request is mapped. Routes are
    ''' tried in array order, so the more specific patterns must stay above the general ones that
    ''' would also match them.
    ''' </summary>
    Protected Sub Application_BeginRequest(ByVal sender As Object, ByVal e As EventArgs)
        ' AppRelativeCurrentExecutionFilePath starts with "~/", which Substring(2) drops, and the
        ' query keeps its leading "?". For ~/search?q=x the string is "search?q=x": this fails
        ' ^search/?$ and matches ^search/?(\?|$) further down. A bare ~/search matches the first
        ' route and goes to pages/search.aspx.
        Dim strUrl As String = Request.AppRelativeCurrentExecutionFilePath.Substring(2) & Request.Url.Query

        For intIndex As Integer = 0 To m_arrRoutes.GetUpperBound(0)
            Dim objMatch As Match = Regex.Match(strUrl, m_arrRoutes(intIndex, 0), RegexOptions.IgnoreCase)
            If objMatch.Success Then
                ' Result fills $1, $2 and so on from the captured groups: "wiki/home" matches
                ' ^wiki/([^/?]+)/?(\?|$) and becomes "pages/wikipage.aspx?id=home".
                Dim strTarget As String = objMatch.Result(m_arrRoutes(intIndex, 1))
                ' The original query is appended without its "?", joined with "&" when the target
                ' already has a query: blog/news?x=1 gives pages/blogpage.aspx?id=news&x=1. A
                ' query of just "?" has length 1 and adds nothing. IIf returns Object, hence the
                ' ToString.
                If Request.Url.Query.Length > 1 Then strTarget &= IIf(strTarget.Contains("?"), "&", "?").ToString & Request.Url.Query.Substring(1)
                ' Passing False leaves the client path unrebased, so relative links in the page
                ' still resolve against the friendly URL the browser asked for.
                Context.RewritePath("~/" & strTarget, False)
                ' Only the first match is used. A path that matches no pattern is served as
                ' requested.
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs after forms authentication has set User, so Identity.Name is the signed-in login name.
    ''' </summary>
    Protected Sub Application_AuthenticateRequest(ByVal sender As Object, ByVal e As EventArgs)
        If Request.IsAuthenticated Then
            ' Users are cached under UserManager.CACHE_KEY, which UserManager clears on changes.
            Dim objUser As Model.User = CType(HttpRuntime.Cache(String.Format(UserManager.CACHE_KEY, User.Identity.Name)), Model.User)
            ' On a cache miss, load the user and store it under the same key so later requests
            ' skip the lookup.
            If objUser Is Nothing Then
                objUser = UserManager.GetByUsername(User.Identity.Name)
                ' A login name that UserManager does not know leaves CurrentUser unset and lets
                ' the request go on.
                If objUser Is Nothing Then Exit Sub
                ' The identity is attached before caching, so the cached copy carries it on later
                ' requests.
                objUser.Identity = New Global.Sysazo.Incentive.Security.IncentiveIdentity(objUser.Username, True)
                HttpRuntime.Cache.Insert(String.Format(UserManager.CACHE_KEY, User.Identity.Name), objUser)
            End If
            ' Set on every authenticated request, whether the user came from the cache or from the
            ' lookup.
            UserManager.CurrentUser = objUser
        End If
    End Sub

End Class
