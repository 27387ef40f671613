Imports System.Web
Imports System.Web.Caching
Imports Sysazo.Incentive.Web
Imports Sysazo.Incentive.Web.Site.Resources
Imports System.Text.RegularExpressions
Imports Sysazo.Incentive.Web.UI.Managers
Imports Sysazo.Incentive.Logic
Imports Sysazo.Incentive.Web.Site.UI
Imports Sysazo.Incentive.Web.Helper
Imports System.Xml
Imports Sysazo.Incentive.Extensions

Namespace Helper
    ''' <summary>
    ''' PageHelper combines shared helpers for text, dates and the ASP.NET cache with instance
    ''' methods. The instance methods build bylines and search excerpts, and they rewrite temporary
    ''' upload references inside a content body into stored files. The only instance state that
    ''' matters is m_colAddedFiles, which UpdateImageSource rebuilds on each call.
    ''' </summary>
    Public Class PageHelper
        ''' <summary>
        ''' Set only by the constructor that takes a page.
        ''' </summary>
        Private m_objCurrentPage As PageBase
        ''' <summary>
        ''' Maps the physical source path of an upload to the URL written into the markup, so a file
        ''' referenced twice in one body is inserted only once. UpdateImageSource creates it fresh
        ''' on each call and UpdateXmlNode reads and fills it, so UpdateXmlNode depends on
        ''' UpdateImageSource having run first.
        ''' </summary>
        Private m_colAddedFiles As Generic.Dictionary(Of String, String)

        ''' <summary>
        ''' Leaves the page reference as Nothing.
        ''' </summary>
        Sub New()

        End Sub

        Sub New(ByVal CurrentPage As PageBase)
            m_objCurrentPage = CurrentPage
        End Sub

        ''' <summary>
        ''' Null or empty input gives Nothing rather than an empty string. Longer text is cut to
        ''' Length characters and then Suffix is appended, so the result is Length plus the suffix
        ''' length: "abcdef" with 3 and "..." gives "abc...".
        ''' </summary>
        <Obsolete("Use StringExtensions.Ellipsis instead.")>
        Public Shared Function TrimString(ByVal Text As String, ByVal Length As Integer, ByVal Suffix As String) As String
            If String.IsNullOrEmpty(Text) Then
                Return Nothing
            End If
            If Text.Length > Length Then
                Return Text.Substring(0, Length) & Suffix
            End If
            Return Text
        End Function

        ''' <summary>
        ''' With no excluded tags, every tag is removed through StripTags. Otherwise a regex removes
        ''' every tag except those whose text starts with an excluded name. Empty or null HTML is
        ''' returned as it came in.
        ''' </summary>
        Public Shared Function CleanHTML(ByVal HTML As String, ByVal ParamArray ExcludeTags() As String) As String
            Dim i As Integer
            Dim tagList As String = ""
            If String.IsNullOrEmpty(HTML) Then
                Return HTML
            End If
            If ExcludeTags.Length > 0 Then
                Dim strTag As String
                For Each strTag In ExcludeTags
                    ' Each excluded name adds four alternatives: the name, a slash and the name,
                    ' the name and a slash, and the name, a space and a slash. The counter i puts
                    ' a "|" between names but not after the last one, so "b" and "i" give
                    ' "b|/b|b/|b /|i|/i|i/|i /".
                    tagList &= strTag & "|/" & strTag & "|" & strTag & "/|" & strTag & " /"
                    If i < ExcludeTags.Length - 1 Then tagList &= "|"
                    i += 1
                Next
            Else
                Return HTML.StripTags()
            End If

            ' Create the regular expression.
            Dim reg As Text.RegularExpressions.Regex
            ' The key contains the tag list, so each distinct list (and each order of the same
            ' names) gets its own cached Regex. The Regex is kept NotRemovable with no expiry.
            ' This path needs HttpContext.Current, unlike HtmlToText.
            Dim regexCacheKey As String = "cleanhtmlregex" & tagList
            If HttpContext.Current.Cache(regexCacheKey) Is Nothing Then
                ' The lookahead is tested against the text right after "<". Because the
                ' alternatives are not grouped, the ">" follows only the last one, so a tag is
                ' kept when its text starts with an excluded name or its slash form. With "b"
                ' excluded, "<b>", "</b>" and "<b class=x>" stay and "<p>" is removed. ".+?" does
                ' not cross a newline.
                reg = New Text.RegularExpressions.Regex("<(?!" & tagList & ">).+?>", Text.RegularExpressions.RegexOptions.IgnoreCase)
                HttpContext.Current.Cache.Insert(regexCacheKey, reg, Nothing, Cache.NoAbsoluteExpiration, Cache.NoSlidingExpiration, CacheItemPriority.NotRemovable, Nothing)
            Else
                reg = CType(HttpContext.Current.Cache(regexCacheKey), Text.RegularExpressions.Regex)
            End If
            'Finally call replace and set return string to result
            Dim Result As String = reg.Replace(HTML, "")

            ' Return the result.
            Return Result
        End Function

        ''' <summary>
        ''' Replaces every tag with ReplaceCharacter and then escapes any "&lt;" or "&gt;" left in
        ''' the text. Empty input gives "", unlike TrimString. The Regex is cached only when a
        ''' request context exists; otherwise it is built on each call.
        ''' </summary>
        <Obsolete("Use StringExtensions.StripTags instead.")>
        Public Shared Function HtmlToText(ByVal Html As String, ByVal ReplaceCharacter As String) As String
            Dim matchTag As Regex = Nothing
            If String.IsNullOrEmpty(Html) Then
                Return ""
            End If
            If HttpContext.Current IsNot Nothing AndAlso HttpContext.Current.Cache("incentivereg1") IsNot Nothing Then
                matchTag = CType(HttpContext.Current.Cache("incentivereg1"), Regex)
            End If
            If matchTag Is Nothing Then
                ' "(.|\n)+?" lets a tag span lines and stops at the first ">". For example,
                ' "a<b\nc>d" with " " gives "a d".
                matchTag = New Regex("<(.|\n)+?>", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
                If HttpContext.Current IsNot Nothing Then
                    HttpContext.Current.Cache.Insert("incentivereg1", matchTag, Nothing, Caching.Cache.NoAbsoluteExpiration, Caching.Cache.NoSlidingExpiration, CacheItemPriority.NotRemovable, Nothing)
                End If
            End If
            Dim Out As String = matchTag.Replace(Html, ReplaceCharacter)
            ' Stray angle brackets such as "3 < 4" become entities so the text can go into HTML.
            ' "&" is not escaped.
            Out = Out.Replace("<", "&lt;").Replace(">", "&gt;")
            Return Out
        End Function

        ''' <summary>
        ''' The offset is in hours and may be fractional, with no daylight-saving rule: 12:00 with
        ''' 5.5 gives 17:30.
        ''' </summary>
        Public Shared Function GetDateByTimeZone(ByVal objDate As Date, ByVal dblTimeZone As Double) As Date
            objDate = objDate.AddHours(dblTimeZone)
            Return objDate
        End Function

        ''' <summary>
        ''' An anonymous user keeps the Int16 default of 0, so the date comes back unchanged. A
        ''' signed-in user gets their stored Timezone. Requires a current request with a User.
        ''' </summary>
        Public Shared Function GetDateByTimeZone(ByVal objDate As Date) As Date
            Dim TimeZone As Int16
            If HttpContext.Current.User.Identity.IsAuthenticated Then
                TimeZone = UserManager.CurrentUser.Timezone
            End If
            Return GetDateByTimeZone(objDate, TimeZone)
        End Function

        Public Shared Function ConvertToXmlDate(ByVal TheDate As Date) As String
            ' Year 1 is the year of an unset Date (Nothing), which is written as an empty string.
            ' Other dates use a sortable form without offset or fraction.
            If TheDate.Year <> 1 Then
                Return Format(TheDate, "yyyy-MM-ddTHH:mm:ss")
            Else
                Return ""
            End If
        End Function

        Public Shared Function ConvertFromXmlDate(ByVal TheDate As String) As Date
            ' IsDate and CDate parse by the current culture. Unparseable text gives Nothing, which
            ' is Date.MinValue and the value that ConvertToXmlDate turns back into "".
            If IsDate(TheDate) Then
                Return CDate(TheDate)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Both the current UTC time and theDate are shifted by the same user offset, so theDate is
        ''' read as UTC. The minute difference goes through CInt, which rounds. Under 60 minutes
        ''' gives relative text; the same calendar day gives the short time; the day before gives
        ''' Yesterday; the same year gives "d MMM"; anything else adds the year. At 15:00, a date of
        ''' 14:20 gives 40 minutes ago, and 09:00 gives 360 minutes, so it shows the time.
        ''' </summary>
        Public Function GetDateLine(ByVal theDate As Date) As String
            Dim strDate As String
            Dim dtCurrentDate As Date = GetDateByTimeZone(Date.UtcNow)
            theDate = GetDateByTimeZone(theDate)
            Dim min As Integer = CInt(dtCurrentDate.Subtract(theDate).TotalMinutes)
            If min < 60 Then
                ' Only exactly 1 uses the singular resource; 0 uses the plural one.
                If min = 1 Then
                    strDate = String.Format(Resources.incentive.OneMinuteAgo, min.ToString())
                Else
                    strDate = String.Format(Resources.incentive.NumberOfMinutesAgo, min.ToString())
                End If
            ElseIf theDate.Date = dtCurrentDate.Date Then
                strDate = theDate.ToString("t")
            ElseIf theDate.Date.AddDays(1) = dtCurrentDate.Date Then
                strDate = Resources.incentive.Yesterday
            ElseIf theDate.Year = dtCurrentDate.Year Then
                strDate = theDate.ToString("d MMM")
            Else
                strDate = theDate.ToString("d MMM, yyyy")
            End If
            Return strDate
        End Function

        ''' <summary>
        ''' Files get the InString prefix and comments get the Re prefix, each linking the parent by
        ''' URL and title. Other types, or content with no parent, get no prefix. Any type other
        ''' than CreatedBy uses the modified user, name and date.
        ''' </summary>
        Public Function GetByline(ByVal objContent As Model.Content, ByVal type As Model.ChangeItemType) As String
            Dim strRE As String = ""
            If objContent.Parent IsNot Nothing Then
                Select Case objContent.Type
                    Case Model.ContentType.File
                        strRE = String.Format("{0} <a href=""{1}"" title=""{2}"">{2}</a> ", Resources.incentive.InString, objContent.Parent.Url, objContent.Parent.Title)
                    Case Model.ContentType.Comment, Model.ContentType.Comment
                        strRE = String.Format("{0}<a href=""{1}"" title=""{2}"">{2}</a> ", Resources.incentive.Re, objContent.Parent.Url, objContent.Parent.Title)
                End Select
            End If
            If type = Model.ChangeItemType.CreatedBy Then
                Return String.Format("{0}{1}", strRE, GetChangedBy(objContent.CreatedBy, objContent.CreatedName, objContent.Created))
            Else
                Return String.Format("{0}{1}", strRE, GetChangedBy(objContent.ModifiedBy, objContent.ModifiedName, objContent.Modified))
            End If
        End Function

        ''' <summary>
        ''' Builds the same parent prefix as GetByline without the author part, so it gives "" when
        ''' there is no parent or the type is neither File nor Comment.
        ''' </summary>
        Public Function GetRelatedTo(ByVal objContent As Model.Content) As String
            Dim strRE As String = ""
            If objContent.Parent IsNot Nothing Then
                Select Case objContent.Type
                    Case Model.ContentType.File
                        strRE = String.Format("{0} <a href=""{1}"" title=""{2}"">{2}</a> ", Resources.incentive.InString, objContent.Parent.Url, objContent.Parent.Title)
                    Case Model.ContentType.Comment, Model.ContentType.Comment
                        strRE = String.Format("{0}<a href=""{1}"" title=""{2}"">{2}</a> ", Resources.incentive.Re, objContent.Parent.Url, objContent.Parent.Title)
                End Select
            End If
            Return strRE
        End Function

        Public Function UrlEncodeString(ByVal Query As String) As String
            Return HttpUtility.UrlEncode(Query)
        End Function


        ''' <summary>
        ''' Splits on single spaces only; the empty pieces from repeated spaces are skipped.
        ''' Connective words and symbols are dropped and the other words are lowercased, with
        ''' duplicates kept: "Cats and Dogs" gives "cats" and "dogs". Null or empty input gives an
        ''' empty list.
        ''' </summary>
        Public Function GetQueryWords(ByVal Query As String) As List(Of String)
            Dim lisWords As New List(Of String)
            If Not String.IsNullOrEmpty(Query) Then
                Dim foundAnd As Boolean
                Dim strWord As String
                For Each strWord In Query.Split(Chr(32))
                    If Not String.IsNullOrEmpty(strWord) Then
                        Select Case strWord
                            Case "and", "och", "&", "+", "or", "eller", "|"
                                foundAnd = True
                            Case Else
                                lisWords.Add(strWord.ToLower)
                        End Select
                    End If
                Next
            End If
            Return lisWords
        End Function

        ''' <summary>
        ''' Walks the space-separated words of the original text while Pos tracks the matching index
        ''' in Out, which grows as tags are inserted. A word that starts with a keyword, ignoring
        ''' case, gets only that prefix wrapped. "Catalog list" with "cat" and "b" gives
        ''' "&lt;b&gt;Cat&lt;/b&gt;alog list".
        ''' </summary>
        Public Function MarkQueryWords(ByVal BodyText As String, ByVal WordList As List(Of String), ByVal Tag As String) As String
            Dim Out As String = BodyText

            If String.IsNullOrEmpty(Out) OrElse WordList Is Nothing OrElse WordList.Count = 0 OrElse String.IsNullOrEmpty(Tag) Then
                Return Out
            End If

            Dim Pos As Integer = 0
            Dim Word As String
            Dim Keyword As String
            For Each Word In Out.Split(Chr(32))
                For Each Keyword In WordList
                    If Word.ToLower.StartsWith(Keyword.ToLower) Then
                        Out = Out.Insert(Pos, "<" & Tag & ">")
                        ' The opening tag takes Tag.Length + 2 characters, so this index is the
                        ' end of the keyword inside the shifted text. Exit For wraps only the
                        ' first keyword that matches each word.
                        Out = Out.Insert(Pos + Keyword.Length + 2 + Tag.Length, "</" & Tag & ">")
                        ' The two tags add "<", ">", "</" and ">" (5 characters) plus the tag name
                        ' twice. Adding the word and its space then lands Pos on the next word: in
                        ' the example above, 7 + 8 gives 15, where "list" now starts.
                        Pos += 5 + Tag.Length * 2
                        Exit For
                    End If
                Next
                Pos += Word.Length + 1
            Next
            Return Out
        End Function


        ''' <summary>
        ''' Strips tags and finds the earliest occurrence of any query word, searching in lowercase.
        ''' It backs up to the end of a sentence at most 50 characters before that point, keeps
        ''' about CharacterCount characters, and bolds the query words through MarkQueryWords.
        ''' </summary>
        <Obsolete("Use StringHelper.GetMatchingText instead.")>
        Public Function GetRelevantText(ByVal Body As String, ByVal Query As String, ByVal CharacterCount As Integer) As String
            Dim lisKeywords As New List(Of String)
            Dim TextToSearch As String
            Dim chrEndChars() As Char
            Dim EndChars As String = ".!?"
            chrEndChars = EndChars.ToCharArray
            Dim Offset As Integer
            Dim Pos As Integer
            Dim Start As Integer = -1
            Dim Length As Integer

            If String.IsNullOrEmpty(Body) Then
                Return ""
            End If

            'Get the text from the body
            TextToSearch = Body.StripTags

            If String.IsNullOrEmpty(Query) Then
                ' Returns CharacterCount - 1 characters, so 100 gives 99.
                If TextToSearch.Length >= CharacterCount Then
                    Return TextToSearch.Substring(0, CharacterCount - 1)
                Else
                    Return TextToSearch
                End If
            End If

            'Get the query words
            lisKeywords = GetQueryWords(Query)

            'Loop through all the words and find the next occurence
            For Each strKeyword As String In lisKeywords
                'Get the offset from the last found location
                Pos = TextToSearch.ToLower.IndexOf(strKeyword)
                'If this one is found before the earliest occurence push pos (place)
                If Pos < Start OrElse Start = -1 Then
                    'We skip those not found
                    If Pos <> -1 Then Start = Pos
                End If
            Next

            'We found some keywords
            If Start > 0 Then
                'Find the closest .!? and start there
                If Start > 50 Then
                    ' LastIndexOfAny searches backward over the 50 positions ending at Start. With
                    ' Start at 120 and a "." at 100, the excerpt starts at 101; with no sentence
                    ' end in range, it starts at 70, which may be mid-word. A keyword found at
                    ' index 0 takes the Else branch below, which also starts at 0.
                    Pos = TextToSearch.LastIndexOfAny(chrEndChars, Start, 50)
                    If Pos <> -1 Then Pos += 1 'Dont use the last dot, start at next character
                    Pos = IIf(Pos = -1, Start - 50, Pos) 'Start at 50 characters before the keyword
                Else
                    Pos = TextToSearch.LastIndexOfAny(chrEndChars, Start, Start)
                    If Pos <> -1 Then Pos += 1 'Dont use the last dot, start at next character
                    Pos = IIf(Pos = -1, 0, Pos) 'Start at the beginning of the text
                End If
                'We have found the start, now find the end
                Offset = Pos
                ' Length is an end index, capped at the text length. The Substring then keeps one
                ' character fewer than the span: text of 500, Offset 70 and count 200 give 199
                ' characters starting at 70. TrimStart drops the space that follows a sentence
                ' end.
                Length = Offset + CharacterCount
                If Length >= TextToSearch.Length Then Length = TextToSearch.Length
                TextToSearch = TextToSearch.Substring(Offset, Length - Offset - 1)
                TextToSearch = TextToSearch.TrimStart(Chr(32))
            Else
                'Nothing found, just return the first words
                If TextToSearch.Length >= CharacterCount Then
                    TextToSearch = TextToSearch.Substring(0, CharacterCount - 1)
                End If
            End If

            'Return the text with keywords marked
            Return MarkQueryWords(TextToSearch, lisKeywords, "b")
        End Function

        ''' <summary>
        ''' Combines HelpID, the current language name and the version of the executing assembly
        ''' into a query string. HelpID is inserted without URL encoding.
        ''' </summary>
        Public Function ResolveHelpUrl(ByVal HelpID As String) As String
            Return String.Format("http://help.sysazo.com/incentive/?id={0}&langid={1}&version={2}", HelpID, Web.UI.Managers.GlobalizationManager.GetLanguageName, System.Reflection.Assembly.GetExecutingAssembly.GetName.Version)
        End Function

        Public Function GetChangedBy(ByVal UserID As Integer, ByVal Name As String, ByVal DateStamp As Date) As String
            ' Shows the By word by default.
            Return GetChangedBy(UserID, Name, DateStamp, True)
        End Function

        Public Function GetChangedBy(ByVal UserID As Integer, ByVal Name As String, ByVal DateStamp As Date, ByVal ShowByString As Boolean) As String
            Dim userCache As Model.User
            Dim arrUsers As Generic.Dictionary(Of Integer, Model.User)
            ' Name is HTML-encoded before it goes into either form of the output.
            Name = HttpContext.Current.Server.HtmlEncode(Name)
            ' All user records share one dictionary under "usercache", stored NotRemovable with no
            ' expiry. A user therefore stays cached until ClearUserFromCache removes them, and a
            ' Nothing result from UserManager.Get is cached too. This first-time branch runs
            ' outside any lock.
            If HttpContext.Current.Cache("usercache") Is Nothing Then
                arrUsers = New Generic.Dictionary(Of Integer, Model.User)
                userCache = UserManager.Get(UserID)
                If Not arrUsers.ContainsKey(UserID) Then
                    arrUsers.Add(UserID, userCache)
                End If
                HttpContext.Current.Cache.Insert("usercache", arrUsers, Nothing, Caching.Cache.NoAbsoluteExpiration, Caching.Cache.NoSlidingExpiration, CacheItemPriority.NotRemovable, Nothing)
            Else
                arrUsers = CType(HttpContext.Current.Cache("usercache"), Generic.Dictionary(Of Integer, Model.User))
                ' Locking on the shared dictionary orders these reads and additions against the
                ' removals in ClearUserFromCache. Insert stores the same instance again.
                SyncLock arrUsers
                    If arrUsers.ContainsKey(UserID) Then
                        userCache = arrUsers(UserID)
                    Else
                        userCache = UserManager.Get(UserID)
                        If Not arrUsers.ContainsKey(UserID) Then
                            arrUsers.Add(UserID, userCache)
                        End If
                        HttpContext.Current.Cache.Insert("usercache", arrUsers, Nothing, Caching.Cache.NoAbsoluteExpiration, Caching.Cache.NoSlidingExpiration, CacheItemPriority.NotRemovable, Nothing)
                    End If
                End SyncLock
            End If

            ' A user who was found and whose ID is not -1 is shown as a link to their profile,
            ' with their encoded status as the title. Otherwise only the plain name is shown.
            ' GetDateLine is appended in both cases.
            If userCache IsNot Nothing AndAlso userCache.ID <> -1 Then
                If Not ShowByString Then
                    Return String.Format("<a href=""{0}"" title=""{1}"">{2}</a> {3}", userCache.Profile.Url, HttpContext.Current.Server.HtmlEncode(userCache.Status), Name, GetDateLine(DateStamp))
                Else
                    Return String.Format("{0} <a href=""{1}"" title=""{2}"">{3}</a> {4}", Resources.incentive.By, userCache.Profile.Url, HttpContext.Current.Server.HtmlEncode(userCache.Status), Name, GetDateLine(DateStamp))
                End If
            Else
                If Not ShowByString Then
                    Return String.Format("{0} {1}", Name, GetDateLine(DateStamp))
                Else
                    Return String.Format("{0} {1} {2}", Resources.incentive.By, Name, GetDateLine(DateStamp))
                End If

            End If
        End Function

        ''' <summary>
        ''' Removes one user so that the next GetChangedBy for that ID loads them again through
        ''' UserManager.Get. It does nothing when the cache or the entry is absent.
        ''' </summary>
        Public Shared Sub ClearUserFromCache(ByVal UserID As Integer)
            If HttpContext.Current.Cache("usercache") IsNot Nothing Then
                Dim arrUsers As Generic.Dictionary(Of Integer, Model.User)
                arrUsers = CType(HttpContext.Current.Cache("usercache"), Generic.Dictionary(Of Integer, Model.User))
                SyncLock arrUsers
                    If arrUsers.ContainsKey(UserID) Then
                        arrUsers.Remove(UserID)
                    End If
                End SyncLock
            End If
        End Sub

        ''' <summary>
        ''' The token that the delete links (?action=delete) carry and that the deleting page compares: a random value kept in
        ''' a cookie of the browser, so a link or image on another site cannot delete through the user's sign-in.
        ''' </summary>
        Public Shared Function DeleteToken() As String
            Dim objCookie As HttpCookie = HttpContext.Current.Request.Cookies("incentivetoken")
            ' A missing or empty cookie gets a new GUID of 32 hex digits. The cookie has no
            ' Expires, so it lasts for the browser session. HttpOnly keeps page scripts from
            ' reading it.
            If objCookie Is Nothing OrElse String.IsNullOrEmpty(objCookie.Value) Then
                objCookie = New HttpCookie("incentivetoken", Guid.NewGuid.ToString("N")) With {.HttpOnly = True}
                HttpContext.Current.Response.Cookies.Add(objCookie)
                'Later calls in the same request read the same value (Mono's host does not copy a new response cookie to the request)
                HttpContext.Current.Request.Cookies.Set(objCookie)
            End If
            Return objCookie.Value
        End Function

        ''' <summary>
        ''' Splits on commas, then trims and lowercases each tag, dropping blanks and repeats while
        ''' keeping the order of first appearance: " News, news ,,Sport" gives "news" and "sport".
        ''' </summary>
        Public Shared Function GetTags(ByVal Tags As String) As List(Of String)
            Dim Out As New List(Of String)
            If Not String.IsNullOrEmpty(Tags) Then
                Dim Tag As String
                For Each Tag In Tags.Split(","c)
                    If Tag.Trim.Length > 0 AndAlso Not Out.Contains(Tag.Trim.ToLower) Then
                        Out.Add(Tag.Trim.ToLower)
                    End If
                Next
            End If
            Return Out
        End Function

        Public Shared Function GetSearchPhrase(ByVal Query As String) As String
            ' Query must not be Nothing. A single word gets "*" added, so "cat " gives "cat*",
            ' while "big cat" is returned trimmed and unchanged.
            Dim Out As String = Query.Trim
            If Not Out.Contains(" ") Then
                Out &= "*"
            End If
            Return Out
        End Function


        ''' <summary>
        ''' Runs only when the body contains "&lt;img" or "&lt;a", ignoring case; a body with only
        ''' embeds is left alone. The body is wrapped in an &lt;xhtml&gt; root and parsed as XML, so
        ''' it must be well-formed. Each img, a and embed element is then rewritten.
        ''' </summary>
        Public Sub UpdateImageSource(ByVal objContent As Model.Content, ByVal strInputXhtml As String, ByVal IsNew As Boolean)
            Dim xmlImage As XmlElement
            Dim xmlAnchor As XmlElement
            Dim xmlEmbed As XmlElement
            If Not String.IsNullOrEmpty(strInputXhtml) AndAlso (strInputXhtml.ToLower.IndexOf("<img") <> -1 OrElse strInputXhtml.ToLower.IndexOf("<a") <> -1) Then
                ' A fresh map per call means that duplicate uploads are merged only within one
                ' body.
                m_colAddedFiles = New Generic.Dictionary(Of String, String)
                'Update the body according to what images we added
                Dim doc As New XmlDocument

                'TaggedItem HTML is passed to the xml as an escaped object.
                'This is needed if any <img> HTML elements are present
                doc.LoadXml("<xhtml>" & strInputXhtml.Replace("&", "&amp;") & "</xhtml>")

                'Loop all images and upload updated ones
                For Each xmlImage In doc.SelectNodes("//img")
                    UpdateXmlNode(xmlImage, objContent)
                Next

                For Each xmlAnchor In doc.SelectNodes("//a")
                    UpdateXmlNode(xmlAnchor, objContent)
                Next

                For Each xmlEmbed In doc.SelectNodes("//embed")
                    UpdateXmlNode(xmlEmbed, objContent)
                Next

                'Update the body
                With objContent
                    ' Escaping "&" before parsing and restoring it here lets entities such as
                    ' "&nbsp;" pass through as text. The body is assigned only after every element
                    ' succeeds, so an exception from UpdateXmlNode leaves it untouched.
                    .Body = doc.DocumentElement.InnerXml.Replace("&amp;", "&")
                    ' When IsNew is False, the new body stays on objContent and is not saved here.
                    If IsNew Then
                        ContentManager.Update(objContent, False)
                    End If
                End With
            End If
        End Sub

        ''' <summary>
        ''' Elements without tempid are left as they are. For the others, the physical upload path
        ''' is found, a File is built from the temp attributes, and it is inserted as a child of
        ''' objContent. The element's src or href is then pointed at the new URL and the temp
        ''' attributes are removed.
        ''' </summary>
        Private Sub UpdateXmlNode(ByRef objXmlImage As XmlElement, ByVal objContent As Model.Content)
            Dim objImage As Model.File
            Dim ImagePath As String = String.Empty
            Dim SourcePath As String
            Dim intSize As Integer
            Dim Width As Integer
            Dim Height As Integer
            Dim TempHtmlFolder As String = String.Empty
            If objXmlImage.GetAttribute("tempid") <> "" Then
                objImage = New Model.File
                With objImage
                    If objXmlImage.GetAttribute("temphref") = "2" Then
                        'The image is in a folder it seems
                        If objXmlImage.ParentNode Is Nothing OrElse String.IsNullOrEmpty(CType(objXmlImage.ParentNode, XmlElement).GetAttribute("href")) Then
                            ' UrlDecode runs before MapPath so that escaped names such as "%20"
                            ' map to the real file name.
                            SourcePath = HttpContext.Current.Server.MapPath(HttpContext.Current.Server.UrlDecode(objXmlImage.GetAttribute("src")))
                        Else
                            SourcePath = HttpContext.Current.Server.MapPath(HttpContext.Current.Server.UrlDecode(CType(objXmlImage.ParentNode, XmlElement).GetAttribute("href")))
                        End If
                        ' A failed parse leaves 0; when both width and height are 0, no thumbnail
                        ' is used.
                        If Not String.IsNullOrEmpty(objXmlImage.GetAttribute("tempheight")) Then Integer.TryParse(objXmlImage.GetAttribute("tempheight"), Height)
                        If Not String.IsNullOrEmpty(objXmlImage.GetAttribute("tempwidth")) Then Integer.TryParse(objXmlImage.GetAttribute("tempwidth"), Width)

                    ElseIf objXmlImage.Name.ToLower = "img" Then
                        SourcePath = HttpContext.Current.Server.MapPath(HttpContext.Current.Server.UrlDecode(objXmlImage.GetAttribute("src")))
                    Else
                        SourcePath = HttpContext.Current.Server.MapPath(HttpContext.Current.Server.UrlDecode(objXmlImage.GetAttribute("href")))
                    End If
                    'Only an upload in the temp folder is taken in; the callers report the error as a file that could not be attached
                    If Not IsInTempDir(SourcePath) Then Throw New IO.FileNotFoundException("The file is not an upload in the temp folder.", SourcePath)
                    If Not String.IsNullOrEmpty(objXmlImage.GetAttribute("tempname")) Then
                        .Title = objXmlImage.GetAttribute("tempname")
                    Else
                        .Title = IO.Path.GetFileName(SourcePath)
                    End If

                    ' A missing or unparseable tempsize gives a size of 0.
                    Integer.TryParse(objXmlImage.GetAttribute("tempsize"), intSize)
                    .MimeType = objXmlImage.GetAttribute("tempcontenttype")
                    .Size = intSize
                    .Summary = objXmlImage.GetAttribute("tempdescription")
                    .UploadedPath = SourcePath

                End With
                If objImage IsNot Nothing Then

                    ' Only the first reference to a source path is inserted; later ones reuse the
                    ' URL stored in m_colAddedFiles.
                    If Not m_colAddedFiles.ContainsKey(SourcePath) Then
                        'Add the file if it does not exist in the collection
                        Try
                            objImage.ParentID = objContent.ID
                            ' Insert gives objImage its ID, and the record is reloaded by that ID
                            ' before its URL and thumbnail are read.
                            ContentManager.Insert(objImage, False)
                            objImage = CType(ContentManager.Get(objImage.ID), Model.File)

                            If Height <> 0 OrElse Width <> 0 Then
                                ' Uses the resolved thumbnail URL and falls back to the full file
                                ' URL when that is empty.
                                ImagePath = PathHelper.ResolveUrl(objImage.GetThumbUrl(Width, Height))
                                If String.IsNullOrEmpty(ImagePath) Then ImagePath = objImage.Url.ToString
                                objXmlImage.SetAttribute("src", ImagePath)
                            Else
                                ImagePath = objImage.Url
                                ' Without a size, src changes only when the file's URL is a web
                                ' image; the URL is still used for the href below.
                                If ImageManager.IsWebImage(ImagePath) Then
                                    objXmlImage.SetAttribute("src", ImagePath)
                                End If
                            End If

                        Catch ex As Exception
                            LoggingManager.Log("Could not add file.", ex)
                            Throw ex
                        End Try
                    End If

                    ' After a first insert the path is not yet in the map, so its URL is recorded.
                    ' A repeat path takes the stored URL and sets src from it.
                    If m_colAddedFiles.ContainsKey(SourcePath) Then
                        'Set the image src
                        ImagePath = m_colAddedFiles(SourcePath)
                        objXmlImage.SetAttribute("src", ImagePath)
                    Else
                        m_colAddedFiles.Add(SourcePath, ImagePath)
                    End If

                    ' Anchors get their href. An img or embed marked temphref "1" also updates its
                    ' parent link. One marked "2" points its parent link at the full file URL
                    ' while src may hold a thumbnail. Any other value sets src again.
                    If objXmlImage.Name.ToLower = "a" Then
                        objXmlImage.SetAttribute("href", ImagePath)
                    Else
                        If objXmlImage.GetAttribute("temphref") = "1" Then
                            'Also set href
                            CType(objXmlImage.ParentNode, XmlElement).SetAttribute("href", ImagePath)

                        ElseIf objXmlImage.GetAttribute("temphref") = "2" Then

                            If objXmlImage.ParentNode IsNot Nothing AndAlso Not String.IsNullOrEmpty(CType(objXmlImage.ParentNode, XmlElement).GetAttribute("href")) Then
                                TempHtmlFolder = HttpContext.Current.Request.MapPath(CType(objXmlImage.ParentNode, XmlElement).GetAttribute("href"))
                                CType(objXmlImage.ParentNode, XmlElement).SetAttribute("href", objImage.Url)
                            End If
                            'Delete the folder if it is temp
                            If Not String.IsNullOrEmpty(TempHtmlFolder) AndAlso IO.Directory.Exists(IO.Path.GetDirectoryName(TempHtmlFolder)) AndAlso IsInTempDir(IO.Path.GetDirectoryName(TempHtmlFolder)) Then
                                ' Deletes the whole directory that held the old linked file,
                                ' recursively, and only when that directory is inside the temp
                                ' folder.
                                IO.Directory.Delete(IO.Path.GetDirectoryName(TempHtmlFolder), True)
                            End If
                        Else
                            objXmlImage.SetAttribute("src", ImagePath)
                        End If

                    End If

                End If

                ' The temp attributes are removed so they are not kept in the saved body. This
                ' happens only for elements that carried tempid.
                objXmlImage.RemoveAttribute("tempid")
                objXmlImage.RemoveAttribute("tempcontenttype")
                objXmlImage.RemoveAttribute("tempsize")
                objXmlImage.RemoveAttribute("tempdescription")
                objXmlImage.RemoveAttribute("temphref")

                objXmlImage.RemoveAttribute("tempwidth")
                objXmlImage.RemoveAttribute("tempheight")
                objXmlImage.RemoveAttribute("tempname")
            End If
        End Sub

        'Whether the path lies below the temp folder, where AttachFile and UploadFlash keep the uploads
        Private Shared Function IsInTempDir(ByVal FilePath As String) As Boolean
            ' GetFullPath resolves ".." segments before the prefix is compared, ignoring case,
            ' with the folder from PathHelper.GetTempDir(False).
            Return IO.Path.GetFullPath(FilePath).StartsWith(PathHelper.GetTempDir(False), StringComparison.OrdinalIgnoreCase)
        End Function

        Public Function IsTagValid(ByVal Tag As String) As Boolean
            ' A tag is invalid when any of its characters appears in the "general.tagconvert"
            ' setting, which defaults to the list shown. An empty tag is valid.
            Dim Chars = SettingsManager.Get("general.tagconvert", "#,*@&""¤$<>")
            Dim myChar As Char
            For Each myChar In Tag
                If Chars.IndexOf(myChar) > -1 Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Content without a parent shows "(own title)". Otherwise the title of the first entry in
        ''' Parents is shown, and the content is reloaded. If its direct parent is a different item,
        ''' that parent's title is added: Parents(0) "Projects" and direct parent "Alpha" give
        ''' "(Projects ... Alpha)".
        ''' </summary>
        Public Function GetParentBreadcrumb(ByVal objContent As Model.Content) As String
            Dim objLastParent As Model.Content
            Dim objCurContent As Model.Content
            Dim strParent As String = ""
            Dim strContent As String
            If objContent.Parent IsNot Nothing Then
                objLastParent = objContent.Parents(0)
                strContent = objLastParent.Title
                objCurContent = ContentManager.Get(objContent.ID)
                If objCurContent IsNot Nothing AndAlso objCurContent.Parent IsNot Nothing Then
                    If Not objCurContent.Parent.ID.Equals(objLastParent.ID) Then
                        strParent = objCurContent.Parent.Title
                    End If
                End If
            Else
                strContent = objContent.Title
            End If
            If String.IsNullOrEmpty(strParent) Then
                strParent = String.Format("({0})", strContent)
            Else
                strParent = String.Format("({0} ... {1})", strContent, strParent)
            End If

            Return strParent
        End Function

        Public Shared Function ShortcutPrefix() As String
            ' Fixed text put before a key name when a keyboard shortcut is shown, as in
            ' "Ctrl+Shift+" followed by "S".
            Return "Ctrl+Shift+"
        End Function

    End Class

    ''' <summary>
    ''' Reads typed values from a page StateBag, returning a default when the key is missing. A
    ''' stored value of another type goes through VB conversion, which throws when the value cannot
    ''' be converted.
    ''' </summary>
    Public Class ViewStateHelper

        Public Shared Function GetString(ByRef ViewState As System.Web.UI.StateBag, ByVal Name As String) As String
            ' A missing key gives String.Empty.
            Return If(ViewState(Name) Is Nothing, String.Empty, CStr(ViewState(Name)))
        End Function

        Public Shared Function GetString(ByRef ViewState As System.Web.UI.StateBag, ByVal Name As String, ByVal DefaultValue As String) As String
            Return If(ViewState(Name) Is Nothing, DefaultValue, CStr(ViewState(Name)))
        End Function

        Public Shared Function GetBoolean(ByRef ViewState As System.Web.UI.StateBag, ByVal Name As String, ByVal DefaultValue As Boolean) As Boolean
            Return If(ViewState(Name) Is Nothing, DefaultValue, CBool(ViewState(Name)))
        End Function

        Public Shared Function GetInteger(ByRef ViewState As System.Web.UI.StateBag, ByVal Name As String, ByVal DefaultValue As Integer) As Integer
            Return If(ViewState(Name) Is Nothing, DefaultValue, CType(ViewState(Name), Integer))
        End Function

        Public Shared Function GetByte(ByRef ViewState As System.Web.UI.StateBag, ByVal Name As String, ByVal DefaultValue As Byte) As Byte
            Return If(ViewState(Name) Is Nothing, DefaultValue, CType(ViewState(Name), Byte))
        End Function
    End Class
End Namespace
