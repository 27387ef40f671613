using System;
using Sysazo.Incentive.Logic;

namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// An outside feed that is read into FeedItems. Filter is the package's filter on this feed
    /// (FeedPackageFeed.Filter), read only where the query selects it.
    /// </summary>
    [Serializable]
    public class Feed
    {
        public int ID { get; set; }
        public string RawXml { get; set; }
        public string FeedUrl { get; set; }
        public string SiteUrl { get; set; }
        public string Title { get; set; }
        public string Description { get; set; }
        public bool Enabled { get; set; }
        // A new feed (EditFeed, FeedManager.Synchronize) is stamped now, with no user name.
        public DateTime Created { get; set; } = DateTime.UtcNow;
        public int CreatedBy { get; set; }
        public string CreatedName { get; set; } = string.Empty;
        public DateTime Modified { get; set; } = DateTime.UtcNow;
        public int ModifiedBy { get; set; }
        public string ModifiedName { get; set; } = string.Empty;
        public string Filter { get; set; }
    }

    public class FeedItem : ILikeable
    {
        public int ID { get; set; }
        public int FeedID { get; set; }
        public string RawXml { get; set; }
        public string ItemUrl { get; set; }
        public string Title { get; set; }
        public string Summary { get; set; }
        public string Body { get; set; }
        public DateTime Published { get; set; }
        public DateTime? Updated { get; set; }
        public int Likes { get; set; }

        /// <summary>
        /// The feed the item was read from.
        /// </summary>
        public Feed Feed
        {
            get { return FeedManager.Get(FeedID); }
        }
    }

    /// <summary>
    /// The outcome of one update of a feed.
    /// </summary>
    public class FeedStatus
    {
        public int ID { get; set; }
        public int FeedID { get; set; }
        public DateTime Updated { get; set; }
        public string Message { get; set; }
    }
}
