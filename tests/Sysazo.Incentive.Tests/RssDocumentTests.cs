/*
 * Loads RSS 2.0 and RDF feeds from text through RssDocument and checks the channel, its items and
 * their parsed fields. The RSS case also writes the document back out as RSS and loads that text
 * again. A page with no channel must fail with a FormatException.
 */
using System;
using System.IO;
using System.Linq;
using Sysazo.Incentive.Rss;
using Xunit;

namespace Sysazo.Incentive.Tests
{
    public class RssDocumentTests
    {
        /// <summary>
        /// RssDocument.Load takes a Uri, so the text goes to a temporary file first; finally
        /// deletes the file even when Load throws, as it does in the refused-document test.
        /// </summary>
        private static RssDocument LoadText(string xml)
        {
            string path = Path.GetTempFileName();
            try
            {
                File.WriteAllText(path, xml);
                return RssDocument.Load(new Uri(path));
            }
            finally
            {
                File.Delete(path);
            }
        }

        [Fact]
        public void ReadsRss2AndWritesItBack()
        {
            var doc = LoadText(@"<rss version=""2.0""><channel><title>News</title><link>http://x/</link>
<item><title>One</title><link>http://x/1</link><guid isPermaLink=""false"">id-1</guid>
<pubDate>Tue, 15 Dec 2026 10:00:00 +0200</pubDate><category>a</category><category>b</category></item>
</channel></rss>");

            var item = doc.Channel.Items.Single();
            Assert.Equal("News", doc.Channel.Title);
            Assert.Equal("false", item.Guid.IsPermaLink);
            Assert.Equal("id-1", item.Guid.Text);
            // The pubDate says 10:00 at +0200, and the expected 08:00 shows that the offset is
            // applied before the value is compared.
            Assert.Equal(new DateTime(2026, 12, 15, 8, 0, 0), item.PubDateParsed);
            Assert.Equal(new[] { "a", "b" }, item.Categories.Select(c => c.Text));

            var again = LoadText(doc.ToXml(DocumentType.Rss));
            Assert.Equal("One", again.Channel.Items.Single().Title);
            Assert.Equal("id-1", again.Channel.Items.Single().Guid.Text);
        }

        [Fact]
        public void ReadsRdfItemsBesideTheChannel()
        {
            // In RDF the items sit beside the channel element rather than inside it, yet they
            // still appear in Channel.Items, with dc:date and dc:creator feeding PubDateParsed and
            // Author.
            var doc = LoadText(@"<rdf:RDF xmlns:rdf=""http://www.w3.org/1999/02/22-rdf-syntax-ns#"" xmlns=""http://purl.org/rss/1.0/"" xmlns:dc=""http://purl.org/dc/elements/1.1/"">
<channel><title>Old</title><link>http://y/</link></channel>
<item><title>A</title><link>http://y/a</link><dc:date>2026-12-01T12:00:00Z</dc:date><dc:creator>Ann</dc:creator></item>
</rdf:RDF>");

            var item = doc.Channel.Items.Single();
            Assert.Equal("Old", doc.Channel.Title);
            Assert.Equal("http://y/a", item.Link);
            Assert.Equal("Ann", item.Author);
            Assert.Equal(new DateTime(2026, 12, 1, 12, 0, 0), item.PubDateParsed);
        }

        [Fact]
        public void DocumentWithoutChannelIsRefused()
        {
            Assert.Throws<FormatException>(() => LoadText("<html><body/></html>"));
        }
    }
}
