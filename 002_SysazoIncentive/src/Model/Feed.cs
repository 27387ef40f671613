using System;

namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// An outside feed that is read into FeedItems. Filter is the package's filter on this feed
    /// (FeedPackageFeed.Filter), read only where the query selects it.
    /// </summary>
    public class Feed
    {
        public int ID { get; set; }
        public string RawXml { get; set; }
        public string FeedUrl { get; set; }
        public string SiteUrl { get; set; }
        public string Title { get; set; }
        public string Description { get; set; }
        public bool Enabled { get; set; }
        public DateTime Created { get; set; }
        public int CreatedBy { get; set; }
        public string CreatedName { get; set; }
        public DateTime Modified { get; set; }
        public int ModifiedBy { get; set; }
        public string ModifiedName { get; set; }
        public string Filter { get; set; }
    }

    public class FeedItem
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
