/*
 * Runs the web layer's macro, HTTP handlers and managers inside hand-built ASP.NET requests
 * against the test database. The nested Request supplies the method, path, query, form body and
 * cookie, and captures the status and the bytes sent. Serve wraps a Request in an HttpContext,
 * sets HttpContext.Current for the call and returns the output as UTF-8 text. Pingback and
 * trackback tests start an HttpListener that serves the linking page the handler reads.
 */
using System;
using System.Reflection;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Web;
using System.Web.UI;
using System.Xml.Linq;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;
using Sysazo.Incentive.Web.Handlers;
using Sysazo.Incentive.Web.UI.Macro;
using Sysazo.Incentive.Web.UI.Managers;
using Xunit;

namespace Sysazo.Incentive.Tests
{
    /// <summary>
    /// The web library 003: macro, handlers and managers, on the test database, in a request
    /// made by a worker request of its own (method, query, form body, cookie).
    /// </summary>
    public class WebTests
    {
        /// <summary>
        /// Runs once before the class is first used, so every HttpContext the tests build finds "/"
        /// as the application's virtual path and the test output folder as its physical path in the
        /// AppDomain data.
        /// </summary>
        static WebTests()
        {
            // The application of the requests: "/" in the test folder.
            AppDomain.CurrentDomain.SetData(".appVPath", "/");
            AppDomain.CurrentDomain.SetData(".appPath", AppDomain.CurrentDomain.BaseDirectory);
        }

        /// <summary>
        /// A request to http://localhost/ (application "/") that keeps what the response sends.
        /// </summary>
        class Request : HttpWorkerRequest
        {
            /// <summary>
            /// contentType and cookie may be null, and GetKnownRequestHeader passes that on as an
            /// absent header.
            /// </summary>
            readonly string method, path, query, contentType, cookie;
            readonly byte[] body;
            /// <summary>
            /// Collects every byte the response sends, whether from memory or from a file; Serve
            /// decodes it once the handler returns.
            /// </summary>
            public readonly MemoryStream Output = new MemoryStream();
            /// <summary>
            /// The last status code the runtime sent, read by tests that check a refusal such as
            /// 503.
            /// </summary>
            public int Status;

            public Request(string method, string path, string query, string contentType, string body, string cookie)
            {
                // A null query becomes empty so that GetRawUrl can test its length, and a null
                // body becomes zero bytes so that Content-Length reads 0.
                this.method = method; this.path = path; this.query = query ?? ""; this.contentType = contentType; this.cookie = cookie;
                this.body = Encoding.UTF8.GetBytes(body ?? "");
            }

            public override string GetHttpVerbName() { return method; }
            public override string GetUriPath() { return path; }
            public override string GetQueryString() { return query; }
            /// <summary>
            /// Path /rss.ashx with query a=1 gives /rss.ashx?a=1, and an empty query leaves the
            /// bare path.
            /// </summary>
            public override string GetRawUrl() { return query.Length > 0 ? path + "?" + query : path; }
            public override string GetAppPath() { return "/"; }
            public override string GetAppPathTranslated() { return AppDomain.CurrentDomain.BaseDirectory; }
            public override string GetFilePath() { return path; }
            public override string GetServerName() { return "localhost"; }
            public override string GetHttpVersion() { return "HTTP/1.1"; }
            public override string GetLocalAddress() { return "127.0.0.1"; }
            public override int GetLocalPort() { return 80; }
            public override string GetRemoteAddress() { return "127.0.0.1"; }
            public override int GetRemotePort() { return 5000; }
            /// <summary>
            /// The whole body is handed over up front and reported as complete, so the runtime
            /// reads forms and posted XML from this array alone.
            /// </summary>
            public override byte[] GetPreloadedEntityBody() { return body; }
            public override bool IsEntireEntityBodyIsPreloaded() { return true; }
            /// <summary>
            /// Index is one of HttpWorkerRequest's header constants. Only content type, length,
            /// cookie and host are answered, and null for any other header means it is absent.
            /// </summary>
            public override string GetKnownRequestHeader(int index)
            {
                switch (index)
                {
                    case HeaderContentType: return contentType;
                    case HeaderContentLength: return body.Length.ToString();
                    case HeaderCookie: return cookie;
                    case HeaderHost: return "localhost";
                    default: return null;
                }
            }
            public override void SendStatus(int statusCode, string statusDescription) { Status = statusCode; }
            public override void SendKnownResponseHeader(int index, string value) { }
            public override void SendUnknownResponseHeader(string name, string value) { }
            public override void SendResponseFromMemory(byte[] data, int length) { Output.Write(data, 0, length); }
            /// <summary>
            /// A negative length means the rest of the file from offset: a 12-byte file sent from
            /// offset 0 with length -1 writes all 12 bytes.
            /// </summary>
            public override void SendResponseFromFile(string filename, long offset, long length)
            {
                byte[] data = System.IO.File.ReadAllBytes(filename);
                Output.Write(data, (int)offset, length < 0 ? data.Length - (int)offset : (int)length);
            }
            public override void SendResponseFromFile(IntPtr handle, long offset, long length) { throw new NotSupportedException(); }
            public override void FlushResponse(bool finalFlush) { }
            public override void EndOfRequest() { }
            /// <summary>
            /// The leading slash is trimmed because Path.Combine returns a rooted second path
            /// unchanged, which would drop the base folder; /theme/x maps to theme/x under the test
            /// folder.
            /// </summary>
            public override string MapPath(string virtualPath) { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, virtualPath.TrimStart('/')); }
        }

        /// <summary>
        /// Runs the handler in a new request and returns what it sent.
        /// </summary>
        static string Serve(IHttpHandler handler, Request request)
        {
            HttpContext context = new HttpContext(request);
            // Code under test reads the request through HttpContext.Current, so it is set for the
            // call. It is cleared in finally even when the handler throws, as in the 404 test,
            // where the HttpException passes out of Serve.
            HttpContext.Current = context;
            try
            {
                handler.ProcessRequest(context);
                // Flushing hands the buffered output to the worker request, which writes it into
                // Output before it is read below.
                context.Response.Flush();
            }
            catch (ThreadAbortException)
            {
                // Response.End
                Thread.ResetAbort();
            }
            finally
            {
                HttpContext.Current = null;
            }
            return Encoding.UTF8.GetString(request.Output.ToArray());
        }

        /// <summary>
        /// Content that anyone (the group Everyone) may read and write.
        /// </summary>
        static T Insert<T>(T content, int? parentID) where T : Content
        {
            content.ParentID = parentID;
            content.Visible = true;
            content.AllowedChildren = ContentType.All;
            // Only root content gets this entry, group -1 with AccessMask.All; content with a
            // parent keeps whatever list it was given.
            if (parentID == null)
                content.AccessControlList = new[] { new AccessControlEntry(null, -1, AccessMask.All) };
            // The tests read ID, Slug and Url from the returned object afterwards, so the insert
            // fills them in on the instance it was given.
            ContentManager.Insert(content, false);
            return content;
        }

        /// <summary>
        /// Serves one page at a local address (the source of a pingback or trackback).
        /// </summary>
        static HttpListener ServeSource(string html, out string url)
        {
            // A random port from 20000 to 39999 serves the page, and the prefix ends in a slash as
            // HttpListener requires.
            int port = new Random().Next(20000, 40000);
            url = string.Format("http://127.0.0.1:{0}/source/", port);
            HttpListener listener = new HttpListener();
            listener.Prefixes.Add(url);
            listener.Start();
            // BeginGetContext is called once, so the listener answers a single request, writing
            // the page as UTF-8 and closing the response; the caller disposes the listener through
            // using.
            listener.BeginGetContext(delegate (IAsyncResult ar)
            {
                HttpListenerContext c = listener.EndGetContext(ar);
                byte[] data = Encoding.UTF8.GetBytes(html);
                c.Response.OutputStream.Write(data, 0, data.Length);
                c.Response.Close();
            }, null);
            return listener;
        }

        [Fact]
        public void DefaultMacro_ResolvesWikiLinkAndExpandsToc()
        {
            // The unique title makes the wiki link below resolve to this one page.
            Article target = Insert(new Article() { Title = "Macro target " + Guid.NewGuid().ToString("N"), Body = "<p>t</p>" }, null);
            // The #TOC# marker and the h2 are meant to become a table of contents, and the link of
            // class add points at the target by title; after rendering it must point at the slug
            // and lose the class.
            Article inserted = Insert(new Article()
            {
                Title = "Macro page",
                Body = "<p>#TOC#</p><h2>Intro</h2><p><a class=\"add\" href=\"/wiki/" + target.Title + "\">link</a></p>"
            }, null);
            Content page = ContentManager.Get(inserted.ID);

            // A GET of the page's own wiki path gives the macro a current request while it
            // renders.
            HttpContext.Current = new HttpContext(new Request("GET", "/wiki/" + page.Slug, null, null, null, null));
            // The page being served: Mono's CurrentHandler is what the pipeline pushed.
            typeof(HttpContext).GetMethod("PushHandler", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(HttpContext.Current, new object[] { new Page() });
            try
            {
                // Render rewrites page.Body in place, and the checks below read that body.
                new DefaultMacro().Render(page);
            }
            finally
            {
                HttpContext.Current = null;
            }

            // The body has several top-level elements, so it is wrapped in one root before
            // parsing.
            XElement body = XElement.Parse("<body>" + page.Body + "</body>");
            Assert.Contains(body.Descendants("a"), a => (string)a.Attribute("href") == "/wiki/" + target.Slug && a.Attribute("class") == null);
            Assert.Contains(body.Descendants("ul"), ul => (string)ul.Attribute("id") == "toc" && ul.Value == "Intro");
            Assert.Equal("toc1", (string)body.Descendants("h2").Single().Attribute("id"));
            // The resolved link is stored.
            Assert.Contains("/wiki/" + target.Slug, ContentManager.Get(page.ID).Body);
        }

        [Fact]
        public void RssHandler_ListsThePostsOfABlog()
        {
            Blog blog = Insert(new Blog() { Title = "Rss blog", Body = "<p>About the blog</p>" }, null);
            Post post = Insert(new Post() { Title = "First post", Body = "<p>Post text</p>" }, blog.ID);

            string xml = Serve(new RssHandler(), new Request("GET", "/rss.ashx", "action=blog&target=blog&id=" + blog.Slug, null, null, null));

            // Parsing starts at the <rss element, so anything written before it in the response is
            // skipped.
            XElement channel = XElement.Parse(xml.Substring(xml.IndexOf("<rss"))).Element("channel");
            Assert.Equal("Rss blog", channel.Element("title").Value);
            XElement item = Assert.Single(channel.Elements("item"));
            Assert.Equal("First post", item.Element("title").Value);
            // The item link is built from the request's host, localhost, and the post's slug.
            Assert.Equal("http://localhost/post/" + post.Slug, item.Element("link").Value);
        }

        static string Ping(string source, string target)
        {
            // Builds an XML-RPC call to pingback.ping with the source and target addresses as its
            // two string parameters, and posts it as text/xml.
            string call = "<?xml version=\"1.0\"?><methodCall><methodName>pingback.ping</methodName><params>"
                + "<param><value><string>" + source + "</string></value></param>"
                + "<param><value><string>" + target + "</string></value></param></params></methodCall>";
            return Serve(new PingbackHandler(), new Request("POST", "/pingback.ashx", null, "text/xml", call, null));
        }

        [Fact]
        public void PingbackHandler_StoresPingbackOfALinkingPage()
        {
            // The pingback handler is switched on through the setting before the call.
            SettingsManager.Insert("general.enablepingback", "1");
            Post post = Insert(new Post() { Title = "Pinged post", Body = "<p>p</p>" }, null);
            string target = "http://localhost/post/" + post.Slug, source;

            string response;
            // The local page links to the post, and its title turns up in the stored pingback, so
            // the handler reads the source page.
            using (ServeSource("<html><head><title>Linking page</title></head><body><p>See <a href=\"" + target + "\">this</a></p></body></html>", out source))
                response = Ping(source, target);

            Assert.DoesNotContain("fault", response);
            Assert.Contains("thanks for the pingback", response);
            LinkBack stored = LinkBackManager.GetByUrl(post.ID, source);
            Assert.Equal(LinkBackType.Pingback, stored.Type);
            Assert.Equal("Linking page", stored.Title);
        }

        [Fact]
        public void PingbackHandler_AnswersFaultForUnknownTarget()
        {
            SettingsManager.Insert("general.enablepingback", "1");
            // A wiki address whose slug matches no content; the source page does link to it, so
            // the fault comes from the missing slug.
            string target = "http://localhost/wiki/no-such-page-" + Guid.NewGuid().ToString("N"), source;

            string response;
            using (ServeSource("<a href=\"" + target + "\">x</a>", out source))
                response = Ping(source, target);

            Assert.Contains("<fault>", response);
            Assert.Contains("No content slug found in target url.", response);
        }

        [Fact]
        public void TrackbackHandler_StoresTrackbackAndAnswersNoError()
        {
            SettingsManager.Insert("general.enabletrackback", "1");
            Post post = Insert(new Post() { Title = "Tracked post", Body = "<p>p</p>" }, null);
            string source;

            string response;
            // The source page links to the post. The form sends the other post's title, an
            // excerpt, the blog name and the encoded source address, and the post is picked by id
            // in the query.
            using (ServeSource("<a href=\"http://localhost" + post.Url + "\">x</a>", out source))
                response = Serve(new TrackbackHandler(), new Request("POST", "/trackback.ashx", "id=" + post.ID, "application/x-www-form-urlencoded",
                    "title=Other+post&excerpt=Some+words&blog_name=Other+blog&url=" + HttpUtility.UrlEncode(source), null));

            // An error code of 0 means the trackback was accepted, and the stored row carries the
            // blog name that was sent.
            Assert.Contains("<error>0</error>", response);
            LinkBack stored = LinkBackManager.GetByUrl(post.ID, source);
            Assert.Equal(LinkBackType.Trackback, stored.Type);
            Assert.Equal("Other blog", stored.BlogName);
        }

        [Fact]
        public void TrackbackHandler_AnswersErrorWithoutUrl_And503WhenDisabled()
        {
            SettingsManager.Insert("general.enabletrackback", "1");
            Post post = Insert(new Post() { Title = "Untracked post", Body = "<p>p</p>" }, null);

            // A form without url gives error code 1.
            string response = Serve(new TrackbackHandler(), new Request("POST", "/trackback.ashx", "id=" + post.ID, "application/x-www-form-urlencoded", "title=No+url", null));
            Assert.Contains("<error>1</error>", response);

            SettingsManager.Insert("general.enabletrackback", "0");
            Request refused = new Request("POST", "/trackback.ashx", "id=" + post.ID, "application/x-www-form-urlencoded", "url=http%3A%2F%2Fexample.org%2F", null);
            Serve(new TrackbackHandler(), refused);
            // The setting is restored before the assertion, so a failing check still leaves
            // trackbacks on for the other tests.
            SettingsManager.Insert("general.enabletrackback", "1");
            Assert.Equal(503, refused.Status);
        }

        [Fact]
        public void FileHandler_SendsStoredFileAnd404ForMissingSlug()
        {
            // The temporary file holds the 12 bytes that the record's Size states, and the handler
            // sends its content through UploadedPath.
            string upload = Path.GetTempFileName();
            System.IO.File.WriteAllText(upload, "file content");
            Model.File file = Insert(new Model.File() { Title = "notes.txt", MimeType = "text/plain", Size = 12, UploadedPath = upload }, null);

            Request request = new Request("GET", "/file.ashx", "slug=" + file.Slug, null, null, null);
            string sent = Serve(new FileHandler(), request);

            Assert.Equal("file content", sent);
            // An unknown slug ends in an HttpException with code 404 that leaves Serve, which
            // catches only thread aborts.
            HttpException missing = Assert.Throws<HttpException>(() => Serve(new FileHandler(), new Request("GET", "/file.ashx", "slug=no-such-file", null, null, null)));
            Assert.Equal(404, missing.GetHttpCode());
        }

        [Fact]
        public void PrepareSearch_FiltersTheTypesTheResultsPageLabels()
        {
            // Each letter of the third argument picks one content type: B, P and U give blog, post
            // and profile, and A, C and F give article, comment and file, as the two cases show.
            Assert.Equal(ContentType.Blog | ContentType.Post | ContentType.Profile, Sysazo.Incentive.Web.Helper.ContentHelper.PrepareSearch("x", "", "BPU", null).ContentType);
            Assert.Equal(ContentType.Article | ContentType.Comment | ContentType.File, Sysazo.Incentive.Web.Helper.ContentHelper.PrepareSearch("x", "", "ACF", null).ContentType);
        }

        [Fact]
        public void ThemeManager_GivesTheThemeUrlBelowTheApplication()
        {
            HttpContext.Current = new HttpContext(new Request("GET", "/wiki", null, null, null, null));
            try
            {
                // With "/" as the application path, the theme folder lies directly below the root.
                Assert.Equal("/theme/default/", ThemeManager.CurrentThemeUrl);
            }
            finally
            {
                HttpContext.Current = null;
            }
        }

        [Fact]
        public void GlobalizationManager_TakesCultureFromLanguageCookie()
        {
            // SetCulture changes the test thread's cultures, so both are saved here and put back
            // in finally for later tests on the same thread.
            CultureInfo culture = Thread.CurrentThread.CurrentCulture, uiCulture = Thread.CurrentThread.CurrentUICulture;
            // The cookie alone carries the language; GetKnownRequestHeader answers null for any
            // other header, such as Accept-Language.
            HttpContext.Current = new HttpContext(new Request("GET", "/wiki", null, null, null, "language=de-DE"));
            try
            {
                GlobalizationManager.SetCulture();

                Assert.Equal("de-DE", Thread.CurrentThread.CurrentCulture.Name);
                Assert.Equal("de", GlobalizationManager.GetTwoLetterLanguageName());
            }
            finally
            {
                HttpContext.Current = null;
                Thread.CurrentThread.CurrentCulture = culture;
                Thread.CurrentThread.CurrentUICulture = uiCulture;
            }
        }
    }
}
