/*
 * Tests feeds through FeedManager: their items, likes and status, feed packages that filter items
 * by full text, feed discovery on a served page, serialization, and search. AddFeed and AddItem
 * insert rows that the tests can find again by ID or URL. Each test reads back what it wrote and
 * checks the paging, the order and the totals.
 */
using System;
using System.Linq;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;
using Xunit;

namespace Sysazo.Incentive.Tests
{
    /// <summary>
    /// Feeds, their items and status, feed packages and feed search through FeedManager.
    /// </summary>
    public class FeedManagerTests
    {
        /// <summary>
        /// A GUID in the URL keeps each feed's address unique, so GetByLink finds exactly this
        /// feed.
        /// </summary>
        static Feed AddFeed(string title)
        {
            Feed feed = new Feed()
            {
                RawXml = "<rss/>", FeedUrl = "http://example.org/" + Guid.NewGuid().ToString("N"), Title = title, Enabled = true,
                Created = DateTime.UtcNow, CreatedBy = -1, CreatedName = "test", Modified = DateTime.UtcNow, ModifiedBy = -1, ModifiedName = "test"
            };
            FeedManager.Insert(feed);
            return feed;
        }

        /// <summary>
        /// The item URL is the feed URL plus the title with spaces turned into hyphens, so "other
        /// news" ends in "/other-news". Published is midnight UTC daysAgo days back, so a larger
        /// daysAgo means an older item.
        /// </summary>
        static FeedItem AddItem(Feed feed, string title, int daysAgo)
        {
            FeedItem item = new FeedItem()
            {
                FeedID = feed.ID, RawXml = "<item/>", ItemUrl = feed.FeedUrl + "/" + title.Replace(' ', '-'), Title = title, Summary = "s", Body = title,
                Published = DateTime.UtcNow.Date.AddDays(-daysAgo)
            };
            FeedManager.Insert(item);
            return item;
        }

        [Fact]
        public void Items_ArePagedNewestFirst_AndLikesAndStatusAreKept()
        {
            User user = UserManagerTests.CreateUser(UserManagerTests.Unique("f"), false);
            UserManager.CurrentUser = user;
            Feed feed = AddFeed("Items");
            AddItem(feed, "old", 3);
            FeedItem newest = AddItem(feed, "new", 1);
            FeedItem middle = AddItem(feed, "middle", 2);

            int count = 0;
            // Newest first, page 0 of size 2 holds "new" (1 day) and "middle" (2 days), leaving
            // out "old" (3 days). The count is still 3.
            PagedList<FeedItem> page = FeedManager.GetFeedItems(feed.ID, 0, 2, ref count);
            Assert.Equal(3, count);
            Assert.Equal(new[] { newest.ID, middle.ID }, page.Select(i => i.ID));
            Assert.Equal(feed.ID, FeedManager.GetByFeedItem(middle.ID).ID);
            Assert.Equal(middle.ID, FeedManager.GetFeedItemByLink(feed.ID, middle.ItemUrl).ID);
            Assert.Equal(feed.ID, FeedManager.GetByLink(feed.FeedUrl).ID);

            // Liking twice as the same current user is expected to count once.
            FeedManager.Like(middle.ID);
            FeedManager.Like(middle.ID);
            Assert.Equal(1, FeedManager.GetFeedItem(middle.ID).Likes);
            Assert.True(FeedManager.IsLiked(middle.ID));

            FeedManager.Insert(new FeedStatus() { FeedID = feed.ID, Updated = DateTime.UtcNow, Message = "ok" });
            count = 0;
            Assert.Equal("ok", Assert.Single(FeedManager.GetFeedStatusByFeed(feed.ID, 0, 10, ref count)).Message);

            // After every item is removed, the same page request returns nothing.
            FeedManager.RemoveAllFeedItems(feed.ID);
            count = 0;
            Assert.Empty(FeedManager.GetFeedItems(feed.ID, 0, 2, ref count));
        }

        [Fact]
        public void Package_ShowsItemsOfItsFeedsThroughTheirFullTextFilters()
        {
            UserManager.CurrentUser = UserManagerTests.CreateUser(UserManagerTests.Unique("p"), true);
            string word = UserManagerTests.Unique("x");
            // A package is inserted as content that takes no children.
            FeedPackage package = new FeedPackage() { Title = UserManagerTests.Unique("Package "), Visible = true, AllowedChildren = ContentType.None };
            ContentManager.Insert(package, false);
            Feed filtered = AddFeed("Filtered"), open = AddFeed("Open");
            FeedItem match = AddItem(filtered, word + " news", 1);
            AddItem(filtered, "other news", 1);
            FeedItem any = AddItem(open, "anything", 2);
            // Only items of "filtered" that match the word pass. The empty filter on "open" lets
            // every item of that feed pass.
            FeedManager.AddToPackage(package.ID, filtered.ID, word);
            FeedManager.AddToPackage(package.ID, open.ID, "");

            int count = 0;
            PagedList<FeedItem> items = FeedManager.GetFeedItemsByPackage(package.ID, 0, 10, ref count);
            // "other news" fails the filter. The match (1 day old) comes before "anything" (2 days
            // old), and the total is 2.
            Assert.Equal(new[] { match.ID, any.ID }, items.Select(i => i.ID));
            Assert.Equal(2, count);
            Assert.Equal(word, FeedManager.GetFilter(package.ID, filtered.ID));
            Assert.Equal(2, FeedManager.GetByPackage(package.ID).Count);
            count = 0;
            // Looking up by feed finds the package that holds "open".
            Assert.Equal(package.ID, Assert.Single(FeedManager.GetFeedPackages(open.ID, 0, 10, ref count)).ID);

            FeedManager.RemoveFromPackage(package.ID, filtered.ID);
            Assert.Equal(open.ID, Assert.Single(FeedManager.GetByPackage(package.ID)).ID);
        }

        [Fact]
        public void Synchronize_StoresAFeedThatCannotBeRead()
        {
            // Reading from port 1 on the loopback address fails. The test expects Synchronize to
            // store the feed anyway, with its URL as the title.
            string url = "http://127.0.0.1:1/" + UserManagerTests.Unique("feed") + ".xml";
            FeedManager.Synchronize(url);
            Assert.Equal(url, FeedManager.GetByLink(url).Title);
        }

        [Fact]
        public void FetchFeeds_FindsTheFeedThatAPageAdvertisesUnderARelativeAddress()
        {
            // The server answers "/news.xml" with RSS and every other path with a page that points
            // to the feed by a relative href. FetchFeeds is expected to resolve that href against
            // the page's address and to key the result by the absolute feed URL, with the channel
            // title as the value.
            using (JobTests.LocalServer server = new JobTests.LocalServer(path => path == "/news.xml"
                ? "<?xml version=\"1.0\"?><rss version=\"2.0\"><channel><title>Advertised</title><link>http://127.0.0.1/</link><description>d</description></channel></rss>"
                : "<html><head><link rel=\"alternate\" type=\"application/rss+xml\" href=\"/news.xml\" /></head><body></body></html>"))
                Assert.Equal("Advertised", FeedManager.FetchFeeds(server.Url + "site")[server.Url + "news.xml"]);
        }

        [Fact]
        public void Feeds_OfAPackageBeingEdited_CanBeKeptInViewState()
        {
            // Reads the feed back through Get, so the serialized object is the one FeedManager
            // loads.
            var feeds = new System.Collections.Generic.List<Feed>() { FeedManager.Get(AddFeed("Kept").ID) };

            // The test passes when LosFormatter can serialize the list without throwing. The
            // written text is discarded.
            new System.Web.UI.LosFormatter().Serialize(new System.IO.StringWriter(), feeds);
        }

        [Fact]
        public void Search_FindsFeedsByTheirOwnOrTheirItemsText()
        {
            string word = UserManagerTests.Unique("y");
            Feed byTitle = AddFeed(word + " title"), byItem = AddFeed("Plain");
            AddFeed("Unrelated");
            AddItem(byItem, "about " + word, 1);

            // Search finds "byTitle" by its own title and "byItem" through an item's text. The IDs
            // are sorted because the order of results is not asserted, and this expects the first
            // inserted feed to have the smaller ID.
            Assert.Equal(new[] { byTitle.ID, byItem.ID }, FeedManager.Search(word, 0, 10, null).Select(f => f.ID).OrderBy(id => id));
            int count = 0;
            // GetFeeds matches only a feed's own text, so only "byTitle" is found.
            Assert.Equal(byTitle.ID, Assert.Single(FeedManager.GetFeeds(word, 0, 10, ref count)).ID);
        }
    }
}
