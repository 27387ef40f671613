Imports System.ComponentModel
Imports System.Web.Services
Imports Sysazo.Incentive.Extensions
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Model

<System.Web.Services.WebService(Namespace:="http://sysazo.com/incentive/services")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
<System.ComponentModel.ToolboxItem(False)> _
Public Class feedservice
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Returns the first page of a package's items together with its title and byline.
    ''' </summary>
    <WebMethod()> _
    Public Function GetFeedItems(ByVal Slug As String, ByVal PageSize As Integer) As String()
        Return GetItems(Slug, 0, PageSize, 0, True)
    End Function

    ''' <summary>
    ''' Returns a later page without header fields. ItemCount is passed through to FeedManager.
    ''' </summary>
    <WebMethod()> _
    Public Function AppendFeedItems(ByVal Slug As String, ByVal PageIndex As Integer, _
        ByVal PageSize As Integer, ByVal ItemCount As Integer) As String()
        Return GetItems(Slug, PageIndex, PageSize, ItemCount, False)
    End Function

    <WebMethod()> _
    Public Function GetFeedItem(ByVal ItemID As Integer) As String()
        Dim objHelper As New Web.Site.Helper.PageHelper()
        Dim objItem As FeedItem = FeedManager.GetFeedItem(ItemID)
        ' Creates four slots: heading HTML, byline HTML and a plain-text excerpt, with the last
        ' slot left Nothing. All four stay Nothing if the item is not found.
        Dim arrOutput(3) As String

        If objItem IsNot Nothing Then
            Dim strTitle As String = Server.HtmlDecode(objItem.Title.StripTags())
            ' The title is decoded and stripped of tags, then encoded again. The tooltip shows the
            ' full title, and the visible text is shortened to 22 characters.
            arrOutput(0) = String.Format("<h2 title=""{0}"">{1}</h2>", Server.HtmlEncode(strTitle), Server.HtmlEncode(strTitle.Ellipsis(22)))

            ' Both URLs go through SafeUrl, so any link that is not absolute http or https becomes
            ' "#".
            arrOutput(1) = String.Format("<span class=""byline"">{0} <a href=""{1}"" alt="""" target=""_blank"">{1}</a>, {2} - <a href=""{3}"" alt=""{3}"" target=""_blank"">{4}</a></span>", Resources.incentive.From, SafeUrl(objItem.Feed.SiteUrl), objHelper.GetDateLine(objItem.Published), SafeUrl(objItem.ItemUrl), Resources.incentive.ReadOriginalPost)
            arrOutput(2) = Server.HtmlDecode(objItem.Body).StripTags().Ellipsis(200)
        End If

        Return arrOutput
    End Function

    Private Function GetItems(ByVal strSlug As String, ByVal intPageIndex As Integer, ByVal intPageSize As Integer, ByVal intItemCount As Integer, ByVal blnIncludeHeader As Boolean) As String()
        Dim objPackage As FeedPackage = ContentManager.Get(strSlug)
        Dim objHelper As New Web.Site.Helper.PageHelper()
        ' Slots 0 and 1 hold the title and byline (header requests only), slot 2 the list-item
        ' HTML and slot 3 the item count. Every slot stays Nothing when the slug matches no
        ' package.
        Dim arrOutput(4) As String

        If objPackage IsNot Nothing Then
            Dim objBuilder As New System.Text.StringBuilder()

            If blnIncludeHeader = True Then
                arrOutput(0) = objPackage.Title
                arrOutput(1) = objHelper.GetByline(objPackage, ChangeItemType.ModifiedBy)
            End If

            Dim objItems As Incentive.Collections.PagedList(Of FeedItem) = FeedManager.GetFeedItemsByPackage(objPackage.ID, intPageIndex, intPageSize, intItemCount)

            For Each objItem As FeedItem In objItems
                ' Each item costs an extra FeedManager.Get to show its feed's title. The item ID
                ' is passed to the client-side loadFeed handler.
                objBuilder.AppendFormat("<li><a href=""{5}"" class=""feeditem"" onclick=""loadFeed('{0}', this);return false;"" alt="""" title=""{6}"">{1}</a><span class=""byline"">{2} {3}, {4}</span></li>", objItem.ID, Server.HtmlEncode(objItem.Title.Ellipsis(30)), Resources.incentive.From, Server.HtmlEncode(FeedManager.Get(objItem.FeedID).Title), objHelper.GetDateLine(objItem.Published), SafeUrl(objItem.ItemUrl), Server.HtmlEncode(objItem.Title))
            Next

            ' The empty-feed explanation appears only on the first page; a later page with no
            ' items returns an empty string.
            If objBuilder.Length = 0 AndAlso intPageIndex = 0 Then
                objBuilder.AppendFormat("<li class=""empty""><p>{0}</p><p>{1}</p><p>{2}</p><p>{3}</p></li>", Resources.incentive.FeedIsEmpty, Resources.incentive.FeedErrorSync, Resources.incentive.FeedErrorFilter, Resources.incentive.FeedErrorEmpty)
            End If

            arrOutput(2) = objBuilder.ToString()
            ' A count of zero is reported as "-1"; any other count is returned as text.
            arrOutput(3) = IIf(objItems.ItemCount = 0, "-1", objItems.ItemCount).ToString()
        End If

        Return arrOutput
    End Function

    ''' <summary>
    ''' Accepts only absolute http or https URLs and HTML-encodes them for use in attributes. For
    ''' example, "javascript:x" or a relative "/a" becomes "#".
    ''' </summary>
    Private Function SafeUrl(ByVal strUrl As String) As String
        Dim objUri As System.Uri = Nothing
        If System.Uri.TryCreate(strUrl, System.UriKind.Absolute, objUri) AndAlso _
            (objUri.Scheme = System.Uri.UriSchemeHttp OrElse objUri.Scheme = System.Uri.UriSchemeHttps) Then
            Return Server.HtmlEncode(strUrl)
        End If
        Return "#"
    End Function

End Class
