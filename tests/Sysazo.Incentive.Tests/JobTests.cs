/*
 * Runs the mail, linkback and feed jobs against the shared test database. LocalServer stands in
 * for remote sites on the loopback address: a handler maps each request path to a response body,
 * and Posted keeps POST bodies for the asserts. Each test queues work through a manager and runs
 * the job's Execute once. It then checks what reached the server or the pickup directory, and what
 * is left in the database, with Count querying tables directly.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Web;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Sysazo.Incentive.Helpers;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;
using Xunit;

// The jobs work on every queued row of the shared test database: the tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Sysazo.Incentive.Tests
{
    /// <summary>
    /// The job manager's jobs on the test database: queued mail into the pickup directory of the
    /// test configuration, linkbacks and feeds against a server on 127.0.0.1.
    /// </summary>
    public class JobTests
    {
        /// <summary>
        /// Answers each request on 127.0.0.1 with what the handler returns for its path and body,
        /// and keeps the bodies of the POSTs by path.
        /// </summary>
        internal sealed class LocalServer : IDisposable
        {
            readonly HttpListener listener = new HttpListener();
            public readonly string Url;
            /// <summary>
            /// Keeps the last body posted to each path. It is written under a lock on the listener
            /// thread, and the tests read it once Execute has returned.
            /// </summary>
            public readonly Dictionary<string, string> Posted = new Dictionary<string, string>();

            public LocalServer(Func<string, string> handler)
            {
                // Port 0 lets the system choose a free port. The probe listener is stopped at once
                // so that HttpListener can bind that port.
                TcpListener free = new TcpListener(IPAddress.Loopback, 0);
                free.Start();
                int port = ((IPEndPoint)free.LocalEndpoint).Port;
                free.Stop();
                // The URL ends in a slash, so tests append paths such as "news.xml" straight onto
                // it.
                Url = "http://127.0.0.1:" + port + "/";
                listener.Prefixes.Add(Url);
                listener.Start();
                // A background thread does not keep the test process alive. The loop ends when
                // GetContext throws after Dispose closes the listener.
                new Thread(() =>
                {
                    while (listener.IsListening)
                    {
                        HttpListenerContext context;
                        try { context = listener.GetContext(); }
                        catch { return; }
                        string path = context.Request.Url.AbsolutePath;
                        // The body of a POST is read and stored before the handler builds the
                        // response, so Posted already holds it when the client gets its answer.
                        if (context.Request.HttpMethod == "POST")
                            using (StreamReader reader = new StreamReader(context.Request.InputStream))
                                lock (Posted) Posted[path] = reader.ReadToEnd();
                        // The handler sees only the path, and its text is sent back as UTF-8.
                        byte[] response = Encoding.UTF8.GetBytes(handler(path));
                        context.Response.OutputStream.Write(response, 0, response.Length);
                        context.Response.Close();
                    }
                }) { IsBackground = true }.Start();
            }

            public void Dispose()
            {
                // Closing the listener makes the pending GetContext throw, which ends the serving
                // thread.
                listener.Close();
            }
        }

        static int Count(string sql, int contentID)
        {
            Database database = DatabaseHelper.CreateDatabase();
            DbCommand command = database.GetSqlStringCommand(sql);
            database.AddInParameter(command, "ContentID", DbType.Int32, contentID);
            return Convert.ToInt32(database.ExecuteScalar(command));
        }

        [Fact]
        public void MailQueueJob_WritesQueuedMailToPickupDirectory_AndMarksItSentOrFailed()
        {
            // The pickup directory comes from the smtp section of the configuration and is created
            // if absent.
            string pickup = ((System.Net.Configuration.SmtpSection)System.Configuration.ConfigurationManager.GetSection("system.net/mailSettings/smtp")).SpecifiedPickupDirectory.PickupDirectoryLocation;
            Directory.CreateDirectory(pickup);
            // A random recipient lets the check below find this run's file among files from
            // earlier runs.
            string recipient = "reader" + Guid.NewGuid().ToString("N").Substring(0, 8) + "@localhost";
            MailQueue good = new MailQueue() { Sender = "wiki@localhost", Recipient = recipient, Subject = "Page changed", Body = "Home has been changed.", Status = NotificationStatus.Queued };
            // An invalid recipient address should make this message fail and leave a status
            // message behind.
            MailQueue bad = new MailQueue() { Sender = "wiki@localhost", Recipient = "not an address", Subject = "Page changed", Body = "x", Status = NotificationStatus.Queued };
            MailQueueManager.Insert(good);
            MailQueueManager.Insert(bad);

            new MailQueueJob().Execute();

            Assert.Contains(Directory.GetFiles(pickup), f => System.IO.File.ReadAllText(f).Contains(recipient) && System.IO.File.ReadAllText(f).Contains("Home has been changed."));
            // The test expects Get(0, 0) to return both queued rows so their status can be
            // checked.
            List<MailQueue> queue = MailQueueManager.Get(0, 0);
            Assert.Equal(NotificationStatus.Sent, queue.Single(m => m.ID == good.ID).Status);
            MailQueue failed = queue.Single(m => m.ID == bad.ID);
            Assert.Equal(NotificationStatus.Failed, failed.Status);
            Assert.False(string.IsNullOrEmpty(failed.StatusMessage));
        }

        [Fact]
        public void LinkBackJob_SendsPingbackOrTrackbackAsTheTargetAdvertises_AndEmptiesTheQueue()
        {
            // The handler writes the server's own address into its pages, and that address is
            // known only once the server has started, so it is set just below.
            string url = null;
            using (LocalServer server = new LocalServer(path =>
            {
                switch (path)
                {
                    // This page advertises an XML-RPC pingback endpoint through a link element.
                    case "/pingback-post": return "<html><head><link rel=\"pingback\" href=\"" + url + "xmlrpc\" /></head><body></body></html>";
                    // This page advertises a trackback endpoint only through RDF inside an HTML
                    // comment.
                    case "/trackback-post": return "<html><body><!-- <rdf:RDF><rdf:Description trackback:ping=\"" + url + "trackback?id=7\" /></rdf:RDF> --></body></html>";
                    case "/xmlrpc": return "<?xml version=\"1.0\"?><methodResponse><params><param><value><string>thanks</string></value></param></params></methodResponse>";
                    // A trackback reply with error 0 means the ping was accepted.
                    case "/trackback": return "<?xml version=\"1.0\" encoding=\"iso-8859-1\"?><response><error>0</error></response>";
                    default: return "<html><body>no linkbacks</body></html>";
                }
            }))
            {
                url = server.Url;
                // A random content ID keeps this run's queue rows apart from rows of other runs.
                int contentID = new Random().Next(100000, 900000);
                LinkBackManager.SendLinkBacks(new Post()
                {
                    ID = contentID,
                    Title = "Linking post",
                    Slug = "linking-post",
                    Body = "<p><a href=\"" + url + "pingback-post\">one</a> <a href=\"" + url + "trackback-post\">two</a> <a href=\"" + url + "plain\">three</a></p>"
                });
                // Every link in the body is queued, the plain page included, so there are three
                // rows.
                Assert.Equal(3, Count("SELECT COUNT(*) FROM dbo.LinkBackQueue WHERE ContentID = @ContentID", contentID));

                new LinkBackJob().Execute();

                // The pingback POST is an XML-RPC pingback.ping call naming the linked page.
                Assert.Contains("<methodName>pingback.ping</methodName>", server.Posted["/xmlrpc"]);
                Assert.Contains(url + "pingback-post", server.Posted["/xmlrpc"]);
                // The trackback POST is form-encoded. Its url is expected to end in "post/" plus
                // the slug.
                NameValueCollection form = HttpUtility.ParseQueryString(server.Posted["/trackback"]);
                Assert.Equal("Linking post", form["title"]);
                Assert.EndsWith("post/linking-post", form["url"]);
                // All three rows leave the queue, including the one for the page with no linkback.
                Assert.Equal(0, Count("SELECT COUNT(*) FROM dbo.LinkBackQueue WHERE ContentID = @ContentID", contentID));
            }
        }

        [Fact]
        public void FeedJob_StoresTheItemsOfEnabledFeeds_Only()
        {
            // Every path gets the same RSS, so a read of the disabled feed would have stored items
            // as well.
            using (LocalServer server = new LocalServer(path => @"<?xml version=""1.0""?>
<rss version=""2.0""><channel><title>Local news</title><link>http://127.0.0.1/</link><description>Served by the test</description>
<item><title>First</title><link>http://127.0.0.1/news/1</link><description>One</description><pubDate>Mon, 14 Dec 2026 10:00:00 GMT</pubDate></item>
<item><title>Second</title><link>http://127.0.0.1/news/2</link><description>Two</description><pubDate>Tue, 15 Dec 2026 10:00:00 GMT</pubDate></item>
</channel></rss>"))
            {
                // Only feeds served here are read: the job reads every enabled feed of the database.
                Database database = DatabaseHelper.CreateDatabase();
                database.ExecuteNonQuery(database.GetSqlStringCommand("UPDATE dbo.Feed SET Enabled = 0 WHERE FeedUrl NOT LIKE 'http://127.0.0.1:%'"));
                // The title "Local" is expected to be replaced by the channel title "Local news"
                // when the job reads the feed.
                Feed enabled = new Feed() { FeedUrl = server.Url + "rss", Title = "Local", Enabled = true, Created = DateTime.UtcNow, CreatedBy = -1, CreatedName = "test", Modified = DateTime.UtcNow, ModifiedBy = -1, ModifiedName = "test" };
                Feed disabled = new Feed() { FeedUrl = server.Url + "off", Title = "Off", Enabled = false, Created = DateTime.UtcNow, CreatedBy = -1, CreatedName = "test", Modified = DateTime.UtcNow, ModifiedBy = -1, ModifiedName = "test" };
                FeedManager.Insert(enabled);
                FeedManager.Insert(disabled);

                new FeedJob().Execute();

                int total = 0;
                // Titles are sorted because the order in which items are stored is not asserted.
                Assert.Equal(new[] { "First", "Second" }, FeedManager.GetFeedItems(enabled.ID, 0, 10, ref total).Select(i => i.Title).OrderBy(t => t));
                Assert.Equal("Local news", FeedManager.Get(enabled.ID).Title);
                total = 0;
                // The disabled feed is skipped, so it has no items.
                Assert.Empty(FeedManager.GetFeedItems(disabled.ID, 0, 10, ref total));
            }
        }
    }
}
