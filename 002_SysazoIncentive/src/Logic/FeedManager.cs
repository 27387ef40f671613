using System;
using System.Collections.Generic;
using System.Net;
using System.Text.RegularExpressions;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Data;
using Sysazo.Incentive.Model;
using Sysazo.Incentive.Rss;

namespace Sysazo.Incentive.Logic
{
    public static class FeedManager
    {
        public const string LIKES_CACHE_KEY = "likes-{0}-feeditem";

        /// <summary>
        /// Add a new feed to the package.
        /// </summary>
        /// <param name="contentID"></param>
        /// <param name="feedID"></param>
        /// <param name="filter"></param>
        public static void AddToPackage(int contentID, int feedID, string filter)
        {
            FeedAccess.AddToPackage(contentID, feedID, filter);
        }

        /// <summary>
        /// Attempt to scan for feeds
        /// </summary>
        /// <param name="url"></param>
        /// <returns></returns>
        public static Dictionary<string, string> FetchFeeds(string url)
        {
            Dictionary<string, string> feeds = new Dictionary<string, string>();
            if (String.IsNullOrEmpty(url))
                return feeds;

            // Make sure the url starts with http
            if (!url.StartsWith("http://") &&
                !url.StartsWith("https://"))
                url = String.Format("http://{0}", url);

            // Prevent adding duplicate feeds
            Feed existingFeed = FeedManager.GetByLink(url);
            if (existingFeed != null)
            {
                feeds.Add(existingFeed.FeedUrl, existingFeed.Title);
                return feeds;
            }

            // Attempt to load the URL directly, first
            // This prevents us from needing to programatically scan the headers
            try
            {
                RssDocument doc = RssDocument.Load(new Uri(url));
                feeds.Add(url, doc.Channel.Title);
                return feeds;
            }
            catch { }

            // Attempt to scan the content for alternate URLs
            WebClient client = new WebClient();
            client.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)");
            string html;
            try
            {
                // Open the RSS feed
                System.IO.Stream stream = client.OpenRead(url);
                System.IO.StreamReader reader = new System.IO.StreamReader(stream);
                html = reader.ReadToEnd();
            }
            catch
            {
                return feeds;
            }

            if (!String.IsNullOrEmpty(html))
            {
                int currPos, endPos;
                string currUrl, currType;
                int scanLength;

                html = html.ToLower();

                // Find the HEAD tag, to prevent unnecessary scanning
                currPos = html.IndexOf("<head");

                endPos = 0;

                while (currPos != -1)
                {
                    // Find the next LINK tag
                    currPos = html.IndexOf("<link", currPos);
                    if (currPos != -1)
                    {
                        scanLength = currPos;

                        // Find the closing tag
                        endPos = html.IndexOf(">", scanLength + 1);

                        // Get the type
                        currType = GetAttributeValue("type", currPos, endPos, html);

                        // Look for the application/rss+xml type
                        if (Regex.IsMatch(currType, @"application/(rss\+xml|rdf\+xml|atom\+xml)"))
                        {
                            scanLength = currPos;

                            currUrl = GetAttributeValue("href", currPos, endPos, html);
                            if (!String.IsNullOrEmpty(currUrl))
                            {
                                // Try to load the feed
                                try
                                {
                                    currUrl = new Uri(new Uri(url), currUrl).AbsoluteUri;
                                    RssDocument doc = RssDocument.Load(new Uri(currUrl));
                                    feeds.Add(currUrl, doc.Channel.Title);
                                }
                                catch { }
                            }
                        }

                        currPos = endPos;
                    }
                }
            }

            return feeds;
        }

        private static string GetAttributeValue(string attribute, int currentPos, int linkEndPos, string html)
        {
            int currentEnd = 0;

            currentPos = html.IndexOf(attribute + "=", currentPos + 1);
            if (currentPos > linkEndPos)
                return "";

            currentPos = html.IndexOf("\"", currentPos + 1);
            currentEnd = html.IndexOf("\"", currentPos + 1);
            if (currentEnd > linkEndPos)
                return "";

            string result = html.Substring(currentPos + 1, currentEnd - currentPos - 1);
            currentPos = currentEnd;

            return result;
        }

        /// <summary>
        /// Retrieves a feed.
        /// </summary>
        /// <returns></returns>
        public static Feed Get(int ID)
        {
            return FeedAccess.Get(ID);
        }

        /// <summary>
        /// Retrieve a feed by the feed item
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        public static Feed GetByFeedItem(int ID)
        {
            return FeedAccess.GetByFeedItem(ID);
        }

        /// <summary>
        /// Retrieves a feed by the URL
        /// </summary>
        /// <param name="link"></param>
        /// <returns></returns>
        public static Feed GetByLink(string link)
        {
            return FeedAccess.GetByLink(link);
        }

        /// <summary>
        /// Retrieves a feed item.
        /// </summary>
        /// <returns></returns>
        public static FeedItem GetFeedItem(int ID)
        {
            return FeedItemAccess.Get(ID);
        }

        /// <summary>
        /// Retrieves a feed status
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        public static FeedStatus GetFeedStatus(int ID)
        {
            return FeedStatusAccess.Get(ID);
        }

        /// <summary>
        /// Retrieves a feed item by the feed ID and URL.
        /// </summary>
        /// <returns></returns>
        public static FeedItem GetFeedItemByLink(int ID, string link)
        {
            return FeedItemAccess.GetByLink(ID, link);
        }

        /// <summary>
        /// Retrieves the number of feed items for a given feed.
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        internal static int GetFeedItemCount(int ID)
        {
            return FeedItemAccess.GetCount(ID);
        }

        /// <summary>
        /// Retrieves the number of feed status records for a given feed.
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        internal static int GetFeedStatusCount(int ID)
        {
            return FeedStatusAccess.GetCount(ID);
        }

        /// <summary>
        /// Retrieves a list of feed items.
        /// </summary>
        /// <returns></returns>
        public static PagedList<FeedItem> GetFeedItems(int pageIndex, int pageSize, ref int totalItemCount)
        {
            return FeedItemAccess.GetList(pageIndex, pageSize, ref totalItemCount);
        }

        /// <summary>
        /// Retrieves all feed items for a given feed.
        /// </summary>
        /// <returns></returns>
        public static PagedList<FeedItem> GetFeedItems(int feedID, int pageIndex, int pageSize, ref int totalItemCount)
        {
            return FeedItemAccess.GetByFeed(feedID, pageIndex, pageSize, ref totalItemCount);
        }

        /// <summary>
        /// Retrieves a list of feed items for the aggregation feed.
        /// </summary>
        /// <param name="contentID"></param>
        /// <param name="pageIndex"></param>
        /// <param name="pageSize"></param>
        /// <param name="totalItemCount"></param>
        /// <returns></returns>
        public static PagedList<FeedItem> GetFeedItemsByPackage(int contentID, int pageIndex, int pageSize, ref int totalItemCount)
        {
            return FeedItemAccess.GetByPackage(contentID, pageIndex, pageSize, ref totalItemCount);
        }

        /// <summary>
        /// Retrieves a list of feeds in the package.
        /// </summary>
        /// <param name="feedID"></param>
        /// <param name="pageIndex"></param>
        /// <param name="pageSize"></param>
        /// <param name="count"></param>
        public static PagedList<Content> GetFeedPackages(int feedID, int pageIndex, int pageSize, ref int count)
        {
            return FeedAccess.GetFeedPackages(feedID, pageIndex, pageSize, ref count);
        }

        /// <summary>
        /// Retrieves a list of feeds.
        /// </summary>
        /// <returns></returns>
        public static PagedList<Feed> GetFeeds(int pageIndex, int pageSize, ref int totalItemCount)
        {
            return FeedAccess.GetFeeds(pageIndex, pageSize, ref totalItemCount);
        }

        /// <summary>
        /// Retrieves a list of feeds by a given query.
        /// </summary>
        /// <param name="query"></param>
        /// <returns></returns>
        public static PagedList<Feed> GetFeeds(string query, int pageIndex, int pageSize, ref int totalItemCount)
        {
            return FeedAccess.GetFeeds(query, pageIndex, pageSize, ref totalItemCount);
        }
        
        /// <summary>
        /// Retrieves a list of feed statuses.
        /// </summary>
        /// <returns></returns>
        public static PagedList<FeedStatus> GetFeedStatusByFeed(int feedID, int pageIndex, int pageSize, ref int totalItemCount)
        {
            return FeedStatusAccess.GetByFeed(feedID, pageIndex, pageSize, ref totalItemCount);
        }

        /// <summary>
        /// Retrieves packages list of feeds.
        /// </summary>
        /// <returns></returns>
        public static PagedList<Feed> GetByPackage(int contentID, int pageIndex, int pageSize, ref int totalItemCount)
        {
            return FeedAccess.GetByPackage(contentID, pageIndex, pageSize, ref totalItemCount);
        }

        /// <summary>
        /// Retrieves all feeds in the package (no paging, no count query).
        /// </summary>
        public static PagedList<Feed> GetByPackage(int contentID)
        {
            int totalItemCount = -1;
            return FeedAccess.GetByPackage(contentID, 0, 0, ref totalItemCount);
        }

        /// <summary>
        /// Retrieves the filter text.
        /// </summary>
        /// <param name="contentID"></param>
        /// <param name="feedID"></param>
        /// <returns></returns>
        public static string GetFilter(int contentID, int feedID)
        {
            return FeedAccess.GetFilter(contentID, feedID);
        }

        /// <summary>
        /// Inserts a new feed.
        /// </summary>
        /// <param name="feed"></param>
        public static void Insert(Feed feed)
        {
            FeedAccess.Insert(feed);
        }

        /// <summary>
        /// Insert a feed item.
        /// </summary>
        /// <param name="feedItem"></param>
        public static void Insert(FeedItem feedItem)
        {
            FeedItemAccess.Insert(feedItem);
        }

        /// <summary>
        /// Inserts a new feed status.
        /// </summary>
        /// <param name="feedStatus"></param>
        public static void Insert(FeedStatus feedStatus)
        {
            FeedStatusAccess.Insert(feedStatus);
        }

        /// <summary>
        /// Remove a feed.
        /// </summary>
        public static void Remove(int ID)
        {
            FeedAccess.Remove(ID);
        }
        
        /// <summary>
        /// Removes all feed items for a given feed.
        /// </summary>
        /// <param name="ID"></param>
        public static void RemoveAllFeedItems(int ID)
        {
            FeedItemAccess.RemoveAllItems(ID);
        }

        /// <summary>
        /// Removes all feed status for a given feed.
        /// </summary>
        /// <param name="ID"></param>
        public static void RemoveAllFeedStatus(int ID)
        {
            FeedStatusAccess.RemoveAllItems(ID);
        }

        /// <summary>
        /// Remove a feed item.
        /// </summary>
        /// <param name="ID"></param>
        public static void RemoveFeedItem(int ID)
        {
            FeedItemAccess.Remove(ID);
        }

        /// <summary>
        /// Remove a feed status.
        /// </summary>
        /// <param name="ID"></param>
        public static void RemoveFeedStatus(int ID)
        {
            FeedStatusAccess.Remove(ID);
        }

        /// <summary>
        /// Removes filter for the given feed in the specified package.
        /// </summary>
        /// <param name="contentID"></param>
        /// <param name="feedID"></param>
        /// <returns></returns>
        public static void RemoveFromPackage(int contentID, int feedID)
        {
            FeedAccess.RemoveFromPackage(contentID, feedID);
        }

        /// <summary>
        /// Removes filter for the given package.
        /// </summary>
        /// <param name="contentID"></param>
        /// <returns></returns>
        public static void RemoveFromPackage(int contentID)
        {
            FeedAccess.RemoveFromPackage(contentID);
        }

        /// <summary>
        /// Retrieves a list of feeds by a given query using SQL full-text search.
        /// </summary>
        /// <param name="query"></param>
        /// <returns></returns>
        public static PagedList<Feed> Search(string query, int pageIndex, int pageSize, int? totalItemCount)
        {
            return FeedAccess.Search(query, pageIndex, pageSize, totalItemCount);
        }

        /// <summary>
        /// Synchronizes a feed.
        /// </summary>
        /// <param name="feed"></param>
        /// <returns></returns>
        public static Feed Synchronize(Feed feed)
        {
            return Synchronize(feed.FeedUrl);
        }

        /// <summary>
        /// Attempts to create a feed based on the URL.
        /// </summary>
        /// <param name="url"></param>
        /// <returns></returns>
        public static Feed Synchronize(string url)
        {
            RssDocument rssDoc = null;

            Feed f = GetByLink(url);
            if (f != null && !f.Enabled)
            {
                // Ignore disabled feeds
                return null;
            }

            try
            {
                rssDoc = RssDocument.Load(new Uri(url));
            }
            catch (Exception e)
            {
                // Create a new feed if it doesn't exist
                if (f == null)
                {
                    f = new Feed();
                    f.Title = url;
                    f.FeedUrl = url;
                    f.Enabled = true;
                    FeedManager.Insert(f);
                }

                // Store status information
                FeedStatus status = new FeedStatus();
                status.FeedID = f.ID;
                status.Message = e.Message;
                status.Updated = DateTime.UtcNow;
                FeedManager.Insert(status);

                return null;
            }

            if (f == null)
            {
                // Create a new feed if it doesn't exist
                f = new Feed();
                f.Description = rssDoc.Channel.Description;
                f.Enabled = true;
                f.FeedUrl = rssDoc.Url;
                f.RawXml = rssDoc.ToXml(DocumentType.Rss);
                f.SiteUrl = rssDoc.Channel.Link;
                f.Title = rssDoc.Channel.Title;

                FeedManager.Insert(f);
            }
            else
            {
                // Update the feed if the information has changed
                if (f.Title != rssDoc.Channel.Title ||
                    f.Description != rssDoc.Channel.Description)
                {
                    f.Description = rssDoc.Channel.Description;
                    f.Enabled = true;
                    f.RawXml = rssDoc.ToXml(DocumentType.Rss);
                    f.Title = rssDoc.Channel.Title;
                    FeedManager.Update(f);
                }

                // Update the site URL if it has changed
                if (String.IsNullOrEmpty(f.SiteUrl) &&
                    !String.IsNullOrEmpty(rssDoc.Channel.Link))
                {
                    f.SiteUrl = rssDoc.Channel.Link;
                    FeedManager.Update(f);
                }
            }

            // Synchronize the feed items
            string currItemUrl;

            foreach (RssItem rssItem in rssDoc.Channel.Items)
            {
                // Take the guid URL or the item link as the definitive item URL
                // But, only use the guid if it is really a URL, not just a unique ID
                if (rssItem.Guid == null ||
                    (!String.IsNullOrEmpty(rssItem.Guid.IsPermaLink) &&
                     rssItem.Guid.IsPermaLink == "false"))
                {
                    currItemUrl = rssItem.Link;
                }
                else
                {
                    currItemUrl = rssItem.Guid.Text;
                }

                // Check to see if the item already exists
                FeedItem item = GetFeedItemByLink(f.ID, currItemUrl);
                if (item == null)
                {
                    // Add new items
                    item = new FeedItem();
                    item.Body = rssItem.Description;
                    item.FeedID = f.ID;
                    item.ItemUrl = currItemUrl;
                    item.Published = rssItem.PubDateParsed;
                    item.RawXml = "";
                    item.Title = rssItem.Title;
                    item.Updated = DateTime.UtcNow;
                    FeedManager.Insert(item);
                }
                else
                {
                    // Update existing items
                    if (item.Body != rssItem.Description ||
                            item.Title != rssItem.Title ||
                            item.Published != rssItem.PubDateParsed)
                    {
                        item.Body = rssItem.Description;
                        item.Published = rssItem.PubDateParsed;
                        item.Title = rssItem.Title;
                        item.Updated = DateTime.UtcNow;
                        FeedManager.Update(item);
                    }
                }
            }

            return f;
        }

        /// <summary>
        /// Updates a feed.
        /// </summary>
        /// <param name="feed"></param>
        public static void Update(Feed feed)
        {
            feed.Modified = DateTime.UtcNow;
            feed.ModifiedBy = UserManager.CurrentUser.ID;
            feed.ModifiedName = UserManager.CurrentUser.Name;
            FeedAccess.Update(feed);
        }
        
        /// <summary>
        /// Updates a feed item.
        /// </summary>
        /// <param name="feedItem"></param>
        public static void Update(FeedItem feedItem)
        {
            FeedItemAccess.Update(feedItem);
        }

        /// <summary>
        /// Updates a feed status.
        /// </summary>
        /// <param name="feedStatus"></param>
        public static void Update(FeedStatus feedStatus)
        {
            FeedStatusAccess.Update(feedStatus);
        }

        /// <summary>
        /// Updates filter text for a given feed in the specified package.
        /// </summary>
        /// <param name="contentID"></param>
        /// <param name="feedID"></param>
        /// <param name="filter"></param>
        public static void UpdateFilter(int contentID, int feedID, string filter)
        {
            FeedAccess.UpdateFilter(contentID, feedID, filter);
        }


        #region Feed Likes

        private static HashSet<int> GetLikes(int userID)
        {
            string cacheKey = String.Format(LIKES_CACHE_KEY, userID);
            HashSet<int> likes = (HashSet<int>)System.Web.HttpRuntime.Cache[cacheKey];
            if (likes == null)
            {
                likes = FeedItemAccess.GetLikes(userID);
                if (likes != null)
                    System.Web.HttpRuntime.Cache[cacheKey] = likes;
            }

            return likes;
        }

        public static bool IsLiked(int feedItemID)
        {
            return IsLiked(feedItemID, UserManager.CurrentUser.ID);
        }

        public static bool IsLiked(int feedItemID, int userID)
        {
            HashSet<int> likes = GetLikes(userID);
            
            // Determine whether the user has liked this item
            bool isLiked = likes.Contains(feedItemID);

            return isLiked;
        }

        public static void Like(int feedItemID)
        {
            Like(feedItemID, UserManager.CurrentUser.ID);
        }

        public static void Like(int feedItemID, int userID)
        {
            // Insert the like record
            FeedItemAccess.SetLike(feedItemID, userID, true);

            // Clear the cache
            System.Web.HttpRuntime.Cache.Remove(String.Format(LIKES_CACHE_KEY, userID));
        }

        public static void Unlike(int feedItemID)
        {
            Unlike(feedItemID, UserManager.CurrentUser.ID);
        }

        public static void Unlike(int feedItemID, int userID)
        {
            // Remove the like record
            FeedItemAccess.SetLike(feedItemID, userID, false);

            // Clear the cache
            System.Web.HttpRuntime.Cache.Remove(String.Format(LIKES_CACHE_KEY, userID));
        }

        #endregion
    }
}
