Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Sysazo.Incentive.Configuration
Imports Sysazo.Incentive.Web.Site.UI.Controls
Imports Sysazo.Incentive.Extensions.StringExtensions
Imports Sysazo.Incentive.Helpers
Imports Sysazo.Incentive.Collections
Imports System
Imports System.IO
Imports Sysazo.Incentive.Model
Imports Content = Sysazo.Incentive.Model.Content
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.Helper
Imports Sysazo.Incentive.Web.UI
Imports Sysazo.Incentive.Web.UI.Managers

Namespace UI.Pages
    ''' <summary>
    ''' Search result page: OnInit reads the page size and the query-string mode (tag, userid or
    ''' free text), builds m_objQuery or fetches a user list, and LoadResult binds whichever list
    ''' results to the repeater, the filter tabs and the paging links.
    ''' </summary>
    Public Class SearchResult
        Inherits PageBase

        ''' <summary>
        ''' Results per page, 10 by default. OnInit replaces it from the 's' value or the 'pagesize'
        ''' cookie before any search method runs, and LoadResult and every paging link read it.
        ''' </summary>
        Protected m_intPageSize As Integer = 10

        Private m_blnHideSelection As Boolean
        Private m_blnHideFilter As Boolean
        Private m_blnHideSearchField As Boolean
        ''' <summary>
        ''' Built by SearchTag or PrepareSearch and consumed by LoadResult. It stays Nothing on the
        ''' user-content path, which is why repResult_ItemDataBound checks it before highlighting
        ''' terms. LoadResult reads its ExecutionTime only when lblTime is still empty, and the user
        ''' path fills lblTime first.
        ''' </summary>
        Private m_objQuery As Query

        ''' <summary>
        ''' Fixed at 50. It is used as the number of tags loaded into the tag cloud, as the third
        ''' page-size option (top50/btm50), and as the title length for comment results.
        ''' </summary>
        Protected Const m_intTags As Integer = 50
        ''' <summary>
        ''' Stays Nothing unless LoadResult builds the filter list. In that case it holds a
        ''' ready-made class attribute string.
        ''' </summary>
        Protected VisibleFilterClass As String

        Protected Overrides Sub OnPreInit(ByVal e As System.EventArgs)
            MyBase.OnPreInit(e)

            ' CType throws if the master page is not of type MasterPages.site.
            With CType(Master, MasterPages.site)
                .BodyCssClass = "searchpage"
                .ShowSearch = False
                .HelpID = "searchresult"

                'If we are searching for blogs, make the home link point to blogs
                If (Not String.IsNullOrEmpty(Request.QueryString("type")) AndAlso Request.QueryString("type").Equals("blog")) Then
                    ' String.Equals is ordinal and case-sensitive here, so only the exact value
                    ' 'blog' selects the blog menu.
                    .SelectedMenu = "blog"
                End If
            End With
        End Sub

        ''' <summary>
        ''' The setter also toggles radAll, radWiki, radBlog and radFiles. Setting it back to False
        ''' would re-show radios that OnInit hid by settings. radParent is not affected.
        ''' </summary>
        Public Property HideSelection() As Boolean
            Get
                Return m_blnHideSelection
            End Get
            Set(ByVal value As Boolean)
                m_blnHideSelection = value
                radAll.Visible = Not m_blnHideSelection
                radWiki.Visible = Not m_blnHideSelection
                radBlog.Visible = Not m_blnHideSelection
                radFiles.Visible = Not m_blnHideSelection
            End Set
        End Property

        ''' <summary>
        ''' Only the setter changes controls. It hides or shows the whole pnlSearch2 panel.
        ''' </summary>
        Public Property HideSearchField() As Boolean
            Get
                Return m_blnHideSearchField
            End Get
            Set(ByVal value As Boolean)
                m_blnHideSearchField = value
                pnlSearch2.Visible = Not m_blnHideSearchField
            End Set
        End Property

        ''' <summary>
        ''' All request handling happens here in Init, in this order: file download, page size,
        ''' setting-driven visibility, the search itself (first request only), meta information,
        ''' then the selected filter tab.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)

            Dim strQuery As String = String.Empty

            'If the query contains "ix", transmit requested file.
            'If the file won't be found in the filesystem, we continue as if nothing's happened.
            If Not String.IsNullOrEmpty(Request.Item("ix")) Then
                ' The 'ix' value is the path that repExternalIndex_ItemDataBound puts into its
                ' links, looked up in the external catalog. When a file comes back, TransmitFile
                ' ends the response and Return keeps the rest of Init from running. When no file
                ' comes back, the page renders normally.
                Dim file As FileResult = ContentManager.GetIndexFile(0, Request.Item("ix"), SettingsManager.Get("general.externalindexservercatalog"))
                If Not file Is Nothing Then
                    TransmitFile(file.File)
                    Return
                End If
            End If

            'get from the query string or the cookies the requested page size (number of results per page)
            Dim intPageSize As Integer
            ' Page size precedence works like this. A parseable 's' value wins and is clamped to
            ' 1..200: s=500 becomes 200 and s=0 becomes 1. It is then saved in a one-year cookie
            ' at path '/'. Otherwise a cookie value is used only if it already lies within 1..200.
            ' Otherwise the default 10 remains.
            If Not String.IsNullOrEmpty(Request.QueryString("s")) AndAlso Integer.TryParse(Request.QueryString("s"), intPageSize) Then
                If (intPageSize < 1) Then
                    intPageSize = 1
                ElseIf (intPageSize > 200) Then
                    intPageSize = 200
                End If

                ' The clamped value, not the raw request value, is what gets stored in the cookie.
                Response.Cookies("pagesize").Value = intPageSize.ToString()
                Response.Cookies("pagesize").Expires = DateAdd("yyyy", 1, Now())
                Response.Cookies("pagesize").Path = "/"

                m_intPageSize = intPageSize
            ElseIf (Not Request.Cookies("pagesize") Is Nothing AndAlso Integer.TryParse(Request.Cookies("pagesize").Value, intPageSize) AndAlso intPageSize >= 1 AndAlso intPageSize <= 200) Then
                m_intPageSize = intPageSize
            End If

            ' Only 10, 25 and 50 have tabs to mark. Any other size, for example 30, leaves all six
            ' size links unselected.
            If m_intPageSize = 10 Then
                top10.Attributes.Add("class", "selected")
                btm10.Attributes.Add("class", "selected")
            ElseIf m_intPageSize = 25 Then
                top25.Attributes.Add("class", "selected")
                btm25.Attributes.Add("class", "selected")
            ElseIf m_intPageSize = m_intTags Then
                top50.Attributes.Add("class", "selected")
                btm50.Attributes.Add("class", "selected")
            End If

            Dim strTag As String
            Dim intPageIndex As Integer
            Dim strUserID As String
            strTag = Request.QueryString("tag")
            strUserID = Request.QueryString("userid")
            ' A missing or non-numeric 'i' leaves the page index at 0, the first page.
            Integer.TryParse(Request.QueryString("i"), intPageIndex)

            btnSearchResult.ImageUrl = ThemeManager.GetUrl("img/go-small.gif")

            'hide radio buttons, (Wiki Articles or Blog Articles) and their lists of filtering according to our settings
            If SettingsManager.Get("showwiki", "1") <> "1" Then
                radWiki.Visible = False
                liArticles.Visible = False
            End If

            If SettingsManager.Get("showblog", "1") <> "1" Then
                radBlog.Visible = False
                liBlogs.Visible = False
                liPosts.Visible = False
            End If

            'if indexing server catalog is not specified, hide the Files radio button
            If String.IsNullOrEmpty(SettingsManager.Get("general.indexservercatalog")) Then
                radFiles.Visible = False
            End If

            'If it is not post back
            If Not Page.IsPostBack Then
                'If tag is specified then search for tag
                If Not String.IsNullOrEmpty(strTag) Then
                    HideSelection = True
                    HideSearchField = True

                    strQuery = strTag
                    SearchTag(intPageIndex, strTag)
                    'If userid is specified then search for user content
                ElseIf Not String.IsNullOrEmpty(strUserID) Then
                    HideSelection = True
                    HideSearchField = True

                    ' strQuery only feeds the meta information below. For a user search, it is the
                    ' localized 'User' word plus the raw id.
                    strQuery = Resources.incentive.User & " " & strUserID
                    SearchPagesForUser(intPageIndex)
                Else
                    'Perform a new search based on the query
                    strQuery = Request.QueryString("q")
                    PrepareSearch(intPageIndex)
                End If
            End If

            ' This also runs on postbacks, with strQuery still empty.
            ContentHelper.SetMetaInformation(Me, Nothing, strQuery, Nothing)

            Dim strFilter As String = Request.QueryString("filter")
            If Not String.IsNullOrEmpty(strFilter) Then
                ' Lower-casing lets 'A' and 'a' both select the Articles tab. SetFilter writes the
                ' upper-case letters into its links.
                strFilter = strFilter.ToLower()
            End If

            'If the search has been executed using the parent query parameter with value File
            '   then let's select the Files filter
            If Not String.IsNullOrEmpty(Request.QueryString("parent")) AndAlso Request.QueryString("parent").ToLower() = "file" Then
                ' 'parent=file' marks the Files tab whatever 'filter' says, and ToLower lets
                ' 'File' match too.
                liFiles.Attributes("class") = "selected"
            Else
                ' A missing filter or an unknown one such as 'x' reaches Case Else and marks the
                ' All tab.
                Select Case strFilter

                    Case "a"
                        liArticles.Attributes("class") = "selected"

                    Case "b"
                        liBlogs.Attributes("class") = "selected"

                    Case "p"
                        liPosts.Attributes("class") = "selected"

                    Case "c"
                        liComments.Attributes("class") = "selected"

                    Case "f"
                        liFiles.Attributes("class") = "selected"

                    Case "u"
                        liUsers.Attributes("class") = "selected"

                    Case Else
                        liAll.Attributes("class") = "selected"

                End Select
            End If
        End Sub

        Protected Overrides Sub OnLoad(e As System.EventArgs)
            MyBase.OnLoad(e)
        End Sub

        ''' <summary>
        ''' Fills the tag cloud for the requested type and parent, then builds a tag query for
        ''' LoadResult. The query adds no search term and carries the earlier total from 't' into
        ''' its Count.
        ''' </summary>
        Private Sub SearchTag(ByVal intIndex As Integer, ByVal strTag As String)
            Dim enmContentType As ContentType
            Dim objParentContent As Content

            'If the search is limited on a certain parent is given, try to get the parent content
            '   then either way retrieve the tag cloud (dataset containing the most used tags and the number of pages 
            '   that are tagged by the given tag words) based on the given parameters
            objParentContent = ContentManager.Get(Request.QueryString("parent"))
            ' An empty or missing type means All. A type outside the five listed values leaves
            ' enmContentType at the enum's default value.
            Select Case Request.QueryString("type")
                Case "", Nothing
                    enmContentType = Model.ContentType.All
                Case "wiki"
                    enmContentType = Model.ContentType.Article
                Case "blog"
                    enmContentType = Model.ContentType.Blog
                Case "feed"
                    enmContentType = Model.ContentType.FeedPackage
                Case "user"
                    enmContentType = Model.ContentType.Profile
            End Select

            With ctrlTag
                .UseAnchor = True
                If Not String.IsNullOrEmpty(Request.QueryString("type")) Then
                    ' Tag links are rooted at '<root><type>/tag/' only when a type is given.
                    ' Otherwise LinkRootUrl is not set here.
                    .LinkRootUrl = String.Format("{0}{1}/tag/", PathHelper.RootUrl(), Request.QueryString("type"))
                End If

                If Not objParentContent Is Nothing Then
                    ' A feed-package parent gets the global feed-package cloud (parent id Nothing)
                    ' rather than one scoped to that package, and no Slug is set.
                    If objParentContent.Type = Model.ContentType.FeedPackage Then
                        .LoadTags(TagManager.GetTagCloud(Nothing, m_intTags, TagSortOrder.Popularity, Model.ContentType.FeedPackage))
                        lblTagTitle.InnerHtml = Resources.incentive.TagsForFeedPackage

                    Else
                        ' Other parents scope both the links (through Slug) and the cloud to that
                        ' parent. Only Article and Post parents get a titled heading; other types
                        ' leave lblTagTitle as it was.
                        .Slug = objParentContent.Slug

                        .LoadTags(TagManager.GetTagCloud(objParentContent.ID, m_intTags, TagSortOrder.Popularity, enmContentType))
                        Select Case objParentContent.Type
                            Case Model.ContentType.Article
                                lblTagTitle.InnerHtml = String.Format(Resources.incentive.TagsForWiki, objParentContent.Title)
                            Case Model.ContentType.Post
                                lblTagTitle.InnerHtml = String.Format(Resources.incentive.TagsForBlog, objParentContent.Title)
                        End Select
                    End If

                Else
                    lblTagTitle.InnerHtml = Resources.incentive.SearchResultTags
                    .LoadTags(TagManager.GetTagCloud(Nothing, m_intTags, TagSortOrder.Popularity, enmContentType))
                End If
            End With
            lblTagTitle.Visible = True

            m_objQuery = New Query

            With m_objQuery
                .ContentType = enmContentType

                ' The tag is copied into a new string built from its characters.
                .Tag = New String(strTag.ToArray())
                .PageSize = m_intPageSize
                .PageIndex = intIndex
                .AddSearchTerm = False

                Dim strCount As String = Request.QueryString("t")
                Dim intCount As Integer = .Count
                ' On failure, TryParse writes 0 to intCount. A missing or bad 't' therefore sets
                ' Count to 0, not back to the Query's prior Count.
                Integer.TryParse(strCount, intCount)
                .Count = intCount

                If (Not objParentContent Is Nothing) Then
                    .ParentID = objParentContent.ID
                End If
            End With

            ' Nothing tells LoadResult to run the search itself from m_objQuery.
            LoadResult(Nothing)
        End Sub

        ''' <summary>
        ''' Lists content last modified by the given user. The call is timed here because m_objQuery
        ''' is Nothing on this path and cannot supply an execution time.
        ''' </summary>
        Private Sub SearchPagesForUser(ByVal intPageIndex As Integer)
            'Get the content type parameter from the query string
            Dim strContentType = Request.QueryString("type")

            Dim objPages As PagedList(Of Content)

            'Get the userid parameter from the query string
            Dim intUserID As Integer

            'Get the number of pages found in the query string (in case of paging the start of the search is needed, it is previously saved as 't' and passed back from the querystring)
            Dim intPageCount As Integer

            'Get the content type based on the content type in the querystring
            Dim enmContentType As ContentType

            'Calculate run-time
            Dim swSearchUserContentRunTime As New Stopwatch()

            ' Any failure here is logged and swallowed, so LoadResult is never called and nothing
            ' is bound. Failures include a missing or unknown 'type', a non-numeric or signed
            ' 'userid', or an error inside GetForUser.
            Try
                ' Enum.Parse ignores case, so 'Article' and 'article' both work. It throws on a
                ' missing type, whereas SearchTag maps a missing type to All.
                enmContentType = CType(System.Enum.Parse(GetType(ContentType), strContentType, True), ContentType)

                ' NumberStyles.None accepts digits only. '42' parses, while ' 42', '-1' or '+1'
                ' throw and end in the Catch.
                intUserID = Int32.Parse(Request.QueryString("userid"), Globalization.NumberStyles.None)
                ' 't' carries the total from the previous page's links. It is 0 when absent.
                Integer.TryParse(Request.QueryString("t"), intPageCount)

                'Start stopwatch
                swSearchUserContentRunTime.Start()

                'Execute the search
                objPages = ContentManager.GetForUser(intUserID, enmContentType, ChangeItemType.ModifiedBy, intPageIndex, m_intPageSize, intPageCount)

                'Calculate elapsed run time and convert to seconds
                swSearchUserContentRunTime.Stop()

                'Display result run-time
                lblTime.Text = String.Format(Resources.incentive.NumberOfSeconds, Math.Round(swSearchUserContentRunTime.Elapsed.TotalSeconds(), 2).ToString())

                'Don't display RSS feed icon as feed is not generated
                anchorRSS.Visible = False

                ' Passing the list makes LoadResult skip every search branch and only bind and
                ' page it.
                LoadResult(objPages)
            Catch ex As Exception
                LoggingManager.Log("Exception when searching for user content", ex)
            End Try
        End Sub


        ''' <summary>
        ''' Builds the query from q, parent, filter and fromdate through ContentHelper. It then
        ''' restores the search box and scope radios from the request, sets the RSS link, and
        ''' applies paging before LoadResult runs the search.
        ''' </summary>
        Private Sub PrepareSearch(ByVal intPageIndex As Integer)
            m_objQuery = ContentHelper.PrepareSearch(Request.QueryString("q"), Request.QueryString("parent"), Request.QueryString("filter"), Request.QueryString("fromdate"))
            ' Only the exact lower-case 'feed' overrides the content type.
            If Request.QueryString("type") = "feed" Then m_objQuery.ContentType = Model.ContentType.FeedPackage

            Dim strCount As String = Request.QueryString("t")
            Dim intCount As Integer = m_objQuery.Count
            Integer.TryParse(strCount, intCount)
            ' Same as in SearchTag: a missing or bad 't' sets Count to 0.
            m_objQuery.Count = intCount

            ' String.Format turns a missing parent into an empty string, so the comparison below
            ' needs no null check.
            Dim strParent As String = String.Format("{0}", Request.QueryString("parent"))

            txtQueryResult.Text = Request.QueryString("q")

            ' File searches get no RSS link and check only radFiles.
            If strParent = "file" Then
                radFiles.Checked = True
                anchorRSS.Visible = False
            Else
                ' A parent id takes priority over the Space. radParent is labelled with the
                ' parent's title, looked up by id.
                If m_objQuery.ParentID.HasValue Then
                    radParent.Visible = True
                    radParent.Checked = True
                    radParent.Text = ContentManager.Get(m_objQuery.ParentID.Value).Title
                Else
                    ' A Space outside All, Wiki and Blog leaves every scope radio unchecked.
                    Select Case m_objQuery.Space
                        Case Space.All
                            radAll.Checked = True
                        Case Space.Wiki
                            radWiki.Checked = True
                        Case Space.Blog
                            radBlog.Checked = True
                    End Select
                End If
                ' GetSearchQuery reads the radios checked just above, so these lines must stay
                ' after the radio selection.
                anchorRSS.HRef = String.Format("{0}search/rss{1}", IncentiveConfiguration.Current.RootUrl, GetSearchQuery())
                ContentHelper.AddRssLink(Page, anchorRSS.HRef, String.Format(Resources.incentive.RssSearchResultQuery, txtQueryResult.Text))
            End If

            ' Paging is applied after ContentHelper builds the query, so these are the values
            ' LoadResult searches with.
            m_objQuery.PageIndex = intPageIndex
            m_objQuery.PageSize = m_intPageSize

            LoadResult(Nothing)
        End Sub

        ''' <summary>
        ''' When Result is Nothing, the source is chosen by 'parent'. 'file' runs the index search,
        ''' 'externalfile' binds raw rows to its own repeater and returns early, and anything else
        ''' counts matching index files and then runs the content search. When a list is given, it
        ''' is used as is. The rest builds the filter tabs, binds repResult and sets the counts and
        ''' paging links.
        ''' </summary>
        Private Sub LoadResult(ByVal Result As PagedList(Of Content))
            Dim colResult As PagedList(Of Content)

            If Result Is Nothing Then
                If Request.QueryString("parent") = "file" Then
                    colResult = ContentManager.IndexSearch(m_objQuery)
                ElseIf Request.QueryString("parent") = "externalfile" Then
                    Dim intExternalCount As Integer
                    ' The external search reports its total through the ByRef count and bypasses
                    ' repResult, the filter tabs and the no-result handling. A zero-row result
                    ' still shows this repeater.
                    Dim lstExternalRows As List(Of DataRow) = ContentManager.ExternalIndexSearch(m_objQuery, intExternalCount)
                    repExternalIndex.Visible = True
                    repExternalIndex.DataSource = lstExternalRows
                    repExternalIndex.DataBind()
                    pNotFound.Visible = False
                    pCreateNew.Visible = False
                    divFilter.Visible = False
                    ' The shown range is 1-based. Page index 2 with size 10 and 7 rows reads items
                    ' 21 to 27 of the total.
                    lblResultCount.Text = String.Format(Resources.incentive.ReturnedItemsCount, intExternalCount, m_objQuery.PageIndex * m_objQuery.PageSize + 1,
                                              m_objQuery.PageIndex * m_objQuery.PageSize + lstExternalRows.Count)
                    lblSpaceInfo2.Text = lblResultCount.Text
                    lnkPrevTop.HRef = GetPagingLink(m_objQuery.PageIndex - 1, intExternalCount, m_intPageSize)
                    lnkPrevBtm.HRef = lnkPrevTop.HRef
                    lnkNextTop.HRef = GetPagingLink(m_objQuery.PageIndex + 1, intExternalCount, m_intPageSize)
                    lnkNextBtm.HRef = lnkNextTop.HRef
                    lnkPrevTop.Disabled = (m_objQuery.PageIndex = 0)
                    lnkPrevBtm.Disabled = lnkPrevTop.Disabled
                    ' Next is disabled once the pages so far cover the total. Index 1, size 10 and
                    ' total 20 give 20 <= 20, so Next is disabled.
                    lnkNextTop.Disabled = (intExternalCount <= ((m_objQuery.PageIndex + 1) * m_intPageSize))
                    lnkNextBtm.Disabled = lnkNextTop.Disabled
                    ' The page-size links go back to page 0 with the new size and keep the known
                    ' total.
                    top10.HRef = GetPagingLink(0, intExternalCount, 10)
                    top25.HRef = GetPagingLink(0, intExternalCount, 25)
                    top50.HRef = GetPagingLink(0, intExternalCount, m_intTags)
                    btm10.HRef = top10.HRef
                    btm25.HRef = top25.HRef
                    btm50.HRef = top50.HRef
                    anchorRSS.Visible = False
                    Exit Sub
                Else
                    Dim intEstimatedFiles As Integer
                    Dim intExternalEstimatedFiles As Integer
                    ' Index file counts appear only for the All or Files filter, and only for
                    ' catalogs configured in settings. Each hint links to the matching file search
                    ' with the query text URL-encoded.
                    If String.IsNullOrEmpty(Request.QueryString("filter")) OrElse Request.QueryString("filter").ToLower = "f" Then
                        If Not String.IsNullOrEmpty(SettingsManager.Get("general.indexservercatalog")) Then
                            intEstimatedFiles = ContentManager.IndexSearchCount(m_objQuery.Text, False)
                            If intEstimatedFiles > 0 Then
                                indexfiles.Visible = True
                                indexfiles.InnerHtml =
                                    String.Format(Resources.incentive.FoundIndexFiles, intEstimatedFiles, Me.ResolveUrl("~/search/file?q=" & Server.UrlEncode(m_objQuery.Text)))
                            End If
                        End If
                        If Not String.IsNullOrEmpty(SettingsManager.Get("general.externalindexservercatalog")) Then
                            intExternalEstimatedFiles = ContentManager.IndexSearchCount(m_objQuery.Text, True)
                            If intExternalEstimatedFiles > 0 Then
                                externalindexfiles.Visible = True
                                externalindexfiles.InnerHtml =
                                    String.Format(Resources.incentive.FoundExternalIndexFiles, intExternalEstimatedFiles,
                                                  Me.ResolveUrl("~/search/externalfile?q=" & Server.UrlEncode(m_objQuery.Text)))
                            End If
                        End If
                    End If

                    colResult = ContentManager.Search(m_objQuery)
                End If
            Else
                colResult = Result
            End If

            ' Filter tabs are built only for text searches. Tag and user results hide the whole
            ' filter block.
            If String.IsNullOrEmpty(Request.QueryString("tag")) AndAlso String.IsNullOrEmpty(Request.QueryString("userid")) Then
                SetFilter(liAll, "", Resources.incentive.FilterAll, colResult)
                SetFilter(liArticles, "A", Resources.incentive.FilterArticles, colResult)
                SetFilter(liBlogs, "B", Resources.incentive.FilterBlogs, colResult)
                SetFilter(liPosts, "P", Resources.incentive.FilterPosts, colResult)
                SetFilter(liComments, "C", Resources.incentive.FilterComments, colResult)
                SetFilter(liFiles, "F", Resources.incentive.FilterFiles, colResult)
                SetFilter(liUsers, "U", Resources.incentive.FilterUsers, colResult)
                VisibleFilterClass = " class=""filtervisible"""
            Else
                divFilter.Visible = False
            End If

            ' A missing or empty list shows the not-found texts and leaves repResult unbound.
            ' lblTime is then not filled.
            If colResult Is Nothing OrElse colResult.ItemCount = 0 Then
                NoResultFound(True)
                Exit Sub
            End If

            With repResult
                .PageSize = m_intPageSize
                .PageDataSource = colResult
                .DataBind()
            End With

            ' This uses the same 1-based range as the external branch, but takes the list's own
            ' page index, page size and row count.
            lblResultCount.Text = String.Format(Resources.incentive.ReturnedItemsCount, colResult.ItemCount, colResult.PageIndex * colResult.PageSize + 1,
                                              colResult.PageIndex * colResult.PageSize + colResult.Count)
            lblSpaceInfo2.Text = lblResultCount.Text
            ' Links are built only when the neighbouring page exists. Otherwise HRef is not set
            ' here, and the link is disabled further down.
            If (colResult.HasPreviousPage) Then
                lnkPrevTop.HRef = GetPagingLink(colResult.PageIndex - 1, colResult.ItemCount, m_intPageSize)
                lnkPrevBtm.HRef = lnkPrevTop.HRef
            End If
            If (colResult.HasNextPage) Then
                lnkNextTop.HRef = GetPagingLink(colResult.PageIndex + 1, colResult.ItemCount, m_intPageSize)
                lnkNextBtm.HRef = lnkNextTop.HRef
            End If

            top10.HRef = GetPagingLink(0, colResult.ItemCount, 10)
            top25.HRef = GetPagingLink(0, colResult.ItemCount, 25)
            top50.HRef = GetPagingLink(0, colResult.ItemCount, m_intTags)
            btm10.HRef = top10.HRef
            btm25.HRef = top25.HRef
            btm50.HRef = top50.HRef

            lnkPrevTop.Disabled = Not colResult.HasPreviousPage
            lnkPrevBtm.Disabled = lnkPrevTop.Disabled
            lnkNextTop.Disabled = Not colResult.HasNextPage
            lnkNextBtm.Disabled = lnkNextTop.Disabled

            ' The user search fills lblTime first. Only query-based searches take the time from
            ' m_objQuery's ExecutionTime, rounded to two decimals.
            If String.IsNullOrEmpty(lblTime.Text) Then
                lblTime.Text = String.Format(Resources.incentive.NumberOfSeconds, Math.Round(m_objQuery.ExecutionTime.TotalSeconds(), 2).ToString())
            End If
        End Sub

        ''' <summary>
        ''' Writes one filter tab as a link '~/search/&lt;scope&gt;/[type/][letter/]?q=...'. For
        ''' example, filter 'B', parent 'wiki', no type and q 'a b' give '~/search/wiki/B/?q=a+b',
        ''' which is then resolved and HTML-encoded.
        ''' </summary>
        Private Sub SetFilter(ByVal li As HtmlGenericControl, ByVal strFilter As String, ByVal strLabel As String,
                              ByVal colResult As PagedList(Of Content))
            Dim strLink As String = "~/search/"

            'This part handles the content filters and the different search space filters
            'If the search is in the file search result set then the filters are different, depending on the search space
            If Not String.IsNullOrEmpty(SettingsManager.Get("general.indexservercatalog")) AndAlso strFilter = "F" Then
                strLink += "file/"

                'If the search is not in the files result set, but on a given space the result set can be filtered by item types related to that space
            ElseIf Not String.IsNullOrEmpty(Request.QueryString("parent")) AndAlso Request.QueryString("parent").ToLower <> "file" Then
                strLink += Request.QueryString("parent") & "/"

                'In other cases the user has the ability to drill down all the different result providers
            Else
                strLink += "all/"
            End If

            If Not String.IsNullOrEmpty(Request.QueryString("type")) Then
                strLink += Request.QueryString("type") & "/"
            End If

            ' The All tab carries no letter segment.
            If String.IsNullOrEmpty(strFilter) Then
                li.InnerHtml = String.Format("<a href=""{0}"">{1}</a>", Server.HtmlEncode(Me.ResolveUrl(strLink & "?q=" & Server.UrlEncode(Request.QueryString("q")))), strLabel)
            Else
                li.InnerHtml = String.Format("<a href=""{0}"">{1}</a>", Server.HtmlEncode(Me.ResolveUrl(strLink & strFilter & "/?q=" & Server.UrlEncode(Request.QueryString("q")))), strLabel)
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the current path with only q, i, t and s, so other query values such as tag,
        ''' filter or type are dropped from the link. For example, RawUrl '/search/wiki?q=x&amp;i=1'
        ''' with index 2, total 40 and size 10 gives '/search/wiki/?q=x&amp;i=2&amp;t=40&amp;s=10'.
        ''' </summary>
        Private Function GetPagingLink(ByVal pageIndex As Integer, ByVal totalItemCount As Integer, ByVal pageSize As Integer) As String
            Dim urlParameters As New List(Of String)

            Dim strArray() As String = Request.QueryString.AllKeys
            If (Request.QueryString.AllKeys.Contains("q")) Then urlParameters.Add(String.Format("q={0}", Server.UrlEncode(Page.Request.QueryString("q"))))
            urlParameters.Add(String.Format("i={0}", pageIndex))
            urlParameters.Add(String.Format("t={0}", totalItemCount))
            urlParameters.Add(String.Format("s={0}", pageSize))

            Dim strResult As String = Page.Request.RawUrl
            Dim intPos As Integer = strResult.IndexOf("?")
            If (intPos > 0) Then strResult = strResult.Substring(0, intPos)

            ' A slash is appended when missing, so the query string always follows a path ending
            ' in '/'.
            If Not strResult.EndsWith("/") Then strResult &= "/"

            strResult &= "?" & String.Join("&", urlParameters.ToArray())
            Return strResult
        End Function

        ''' <summary>
        ''' Resets the counts to zero and disables both navigation pairs, but still points the size
        ''' links at page 0. The flag gates the message texts, and both shown callers pass True.
        ''' </summary>
        Private Sub NoResultFound(ByVal blnNoPagesFound As Boolean)
            lblResultCount.Text = String.Format(Resources.incentive.ReturnedItemsCount, "0", "0", "0")
            lblSpaceInfo2.Text = lblResultCount.Text

            lnkPrevTop.Disabled = True
            lnkPrevBtm.Disabled = True
            lnkNextTop.Disabled = True
            lnkNextBtm.Disabled = True

            top10.HRef = GetPagingLink(0, 0, 10)
            top25.HRef = GetPagingLink(0, 0, 25)
            top50.HRef = GetPagingLink(0, 0, m_intTags)

            btm10.HRef = top10.HRef
            btm25.HRef = top25.HRef
            btm50.HRef = top50.HRef

            If blnNoPagesFound Then
                ' Blog searches get the not-found text without the create offer. Other searches
                ' also get a link to create a wiki page named after the trimmed query. It is shown
                ' only when the user holds the 'createwiki' policy.
                If radBlog.Checked Then
                    pNotFound.InnerHtml = String.Format(Resources.incentive.NoPagesFound, PathHelper.ResolveUrl("~/pages/advancedsearch.aspx"))
                    pCreateNew.Visible = False
                Else
                    pNotFound.InnerHtml = String.Format(Resources.incentive.NoPagesFound, PathHelper.ResolveUrl("~/pages/advancedsearch.aspx"))
                    pCreateNew.InnerHtml = String.Format(Resources.incentive.ClickToCreateNewArticle, String.Format("{0}pages/createnewpage.aspx?name={1}&typeofpage=wiki&source=search", PathHelper.RootUrl(), Server.UrlEncode(txtQueryResult.Text.Trim())))
                    pCreateNew.Visible = CBool(CType(Page, PageBase).PolicyManager.HasPolicy("createwiki"))
                End If
            End If
        End Sub

        Private Sub btnSearchResult_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSearchResult.Click
            ' Empty text, or text equal to wm.WatermarkText, shows the no-result state in place.
            ' Anything else redirects, so the real search happens on the next request in OnInit.
            If txtQueryResult.Text = wm.WatermarkText OrElse txtQueryResult.Text.Trim.Length = 0 Then
                NoResultFound(True)
            Else
                NewSearch()
            End If
        End Sub

        Private Sub repResult_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repResult.ItemDataBound
            ' Header, footer and separator items are skipped.
            If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
                Dim objContent As Content = CType(e.Item.DataItem, Content)
                Dim strTitle As String = objContent.Title
                Dim strBody As String = objContent.Body
                Dim strRelatedTo As String

                'If it is a comment than instead of the title the first part of the body will be displayed as title
                If objContent.Type = Model.ContentType.Comment Then
                    strTitle = objContent.Body.Ellipsis(m_intTags)
                ElseIf objContent.Type = Model.ContentType.Post OrElse objContent.Type = Model.ContentType.FeedPackage Then
                    If Not String.IsNullOrEmpty(objContent.Summary) Then strBody = objContent.Summary
                End If

                ' The type name, lower-cased, becomes the row's CSS class; ContentType.Article
                ' gives 'article'.
                CType(e.Item.FindControl("repDT"), HtmlControls.HtmlGenericControl).Attributes.Add("class", objContent.Type.ToString.ToLower)

                With CType(e.Item.FindControl("repAnchor"), HtmlControls.HtmlAnchor)
                    ' The anchor text is the title followed by the URL inside a span.
                    .InnerHtml = String.Format("{0}<span>{1}</span>", strTitle, objContent.Url)
                    .HRef = objContent.Url
                End With

                strRelatedTo = PageHelper.GetRelatedTo(objContent)
                If Not String.IsNullOrEmpty(strRelatedTo) Then
                    With CType(e.Item.FindControl("related"), HtmlControls.HtmlGenericControl)
                        .InnerHtml = strRelatedTo
                        .Visible = True
                    End With
                End If

                ' With a query, the snippet is what GetMatchingText picks from the body within 250
                ' characters for the search terms, passed through Emphasize. On the user path
                ' there is no query, so the body is stripped of tags and cut to 250 characters.
                If Not m_objQuery Is Nothing Then
                    CType(e.Item.FindControl("text"), Literal).Text = Helper.StringHelper.Emphasize(Helper.StringHelper.GetMatchingText(strBody, 250, m_objQuery.SearchTerms), m_objQuery.SearchTerms)
                Else
                    CType(e.Item.FindControl("text"), Literal).Text = Ellipsis(StripTags(strBody), 250)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Each external row links back to this page with its full path in 'ix', which OnInit turns
        ''' into a file download. The link text is the file name followed by the full path.
        ''' </summary>
        Private Sub repExternalIndex_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles repExternalIndex.ItemDataBound
            If e.Item.ItemType = ListItemType.Item OrElse e.Item.ItemType = ListItemType.AlternatingItem Then
                Dim row As DataRow = CType(e.Item.DataItem, DataRow)
                Dim strTitle As String = Path.GetFileName(row("path").ToString)
                Dim strPath As String = row("path").ToString
                Dim intFileIndex As Long = CType(row("FileIndex"), Long)

                CType(e.Item.FindControl("repDT"), HtmlControls.HtmlGenericControl).Attributes.Add("class", "file")

                With CType(e.Item.FindControl("repAnchor"), HtmlControls.HtmlAnchor)
                    .InnerHtml = String.Format("{0}<span>{1}</span>", strTitle, strPath)
                    .HRef = "~/pages/searchresult.aspx?ix=" & Server.UrlEncode(strPath)
                End With
            End If
        End Sub

        ''' <summary>
        ''' Redirects to '&lt;root&gt;search&lt;scope&gt;?q=...'. Scope Wiki with text 'foo bar'
        ''' gives '&lt;root&gt;search/wiki?q=foo+bar'. Blank text does nothing.
        ''' </summary>
        Private Sub NewSearch()
            If Not String.IsNullOrEmpty(txtQueryResult.Text.Trim) Then
                Response.Redirect(String.Format("{0}search{1}", IncentiveConfiguration.Current.RootUrl, GetSearchQuery()))
            End If
        End Sub

        Protected Sub radFilter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Text equal to wm.WatermarkText counts as no query, so no redirect happens.
            If txtQueryResult.Text = wm.WatermarkText Then Exit Sub
            NewSearch()
        End Sub

        ''' <summary>
        ''' The radios are tested in the order All, Wiki, Blog, Files, Parent, so the first checked
        ''' one wins. Blank text yields just '?q=' with no scope segment.
        ''' </summary>
        Private Function GetSearchQuery() As String
            Dim strLink As String = ""

            If Not String.IsNullOrEmpty(txtQueryResult.Text.Trim) Then
                If radAll.Checked Then
                    strLink = ""
                ElseIf radWiki.Checked Then
                    strLink = "/wiki"
                ElseIf radBlog.Checked Then
                    strLink = "/blog"
                ElseIf radFiles.Checked Then
                    strLink = "/file"
                ElseIf radParent.Checked Then
                    ' The parent scope reuses the raw 'parent' value from the current request.
                    strLink = String.Format("/{0}", Request.QueryString("parent"))
                End If
            End If

            Return String.Format("{0}?q={1}", strLink, Server.UrlEncode(txtQueryResult.Text.Trim))
        End Function

        ''' <summary>
        ''' Clears anything already buffered, sends the file as an attachment with its MIME type and
        ''' length, then ends the response so no page output follows.
        ''' </summary>
        Private Sub TransmitFile(objFile As FileInfo)
            Page.Response.ClearContent()
            Page.Response.ClearHeaders()
            Page.Response.ContentType = FileHelper.GetMimeType(objFile.Name)
            Page.Response.AddHeader("Content-Length", objFile.Length.ToString)
            ' Browsers reported as 'ie' get a URL-path-encoded file name; others get the name
            ' unchanged.
            If Page.Request.Browser.Browser IsNot Nothing AndAlso Page.Request.Browser.Browser.Equals("ie", StringComparison.InvariantCultureIgnoreCase) Then
                Page.Response.AddHeader("Content-Disposition", String.Format("attachment; filename=""{0}""", Page.Server.UrlPathEncode(objFile.Name)))
            Else
                Page.Response.AddHeader("Content-Disposition", String.Format("attachment; filename=""{0}""", objFile.Name))
            End If

            Page.Response.TransmitFile(objFile.FullName)
            Page.Response.End()
        End Sub
    End Class
End Namespace
