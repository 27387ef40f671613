using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;

namespace Sysazo.Incentive.Rss
{
    /// <summary>
    /// The formats a document can be written in.
    /// </summary>
    public enum DocumentType
    {
        Rss
    }

    /// <summary>
    /// An RSS document: read from a feed (RSS 0.9x/2.0, or RSS 1.0 whose items stand beside the
    /// channel) and written as RSS 2.0.
    /// </summary>
    public class RssDocument
    {
        /// <summary>
        /// The address the document was loaded from.
        /// </summary>
        public string Url { get; set; }

        public string Version { get; set; }
        public RssChannel Channel { get; set; }

        /// <summary>
        /// Reads the feed at the address. Elements are matched by local name, so namespaced
        /// (RSS 1.0) feeds read alike; a document without a channel throws FormatException.
        /// </summary>
        public static RssDocument Load(Uri uri)
        {
            XDocument xml = XDocument.Load(uri.AbsoluteUri);

            XElement channel = xml.Root.DescendantsAndSelf().FirstOrDefault(e => e.Name.LocalName == "channel");
            if (channel == null)
                throw new FormatException("The document at " + uri + " is not an RSS feed.");

            RssDocument doc = new RssDocument();
            doc.Url = uri.ToString();
            doc.Version = (string)xml.Root.Attribute("version");
            doc.Channel = new RssChannel();
            doc.Channel.Title = Value(channel, "title");
            doc.Channel.Link = Value(channel, "link");
            doc.Channel.Description = Value(channel, "description");
            doc.Channel.Language = Value(channel, "language");
            doc.Channel.Generator = Value(channel, "generator");
            doc.Channel.TimeToLive = Value(channel, "ttl");

            List<RssItem> items = new List<RssItem>();
            foreach (XElement e in xml.Root.Descendants().Where(x => x.Name.LocalName == "item"))
            {
                RssItem item = new RssItem();
                item.Title = Value(e, "title");
                item.Link = Value(e, "link");
                item.Description = Value(e, "description");
                item.Author = Value(e, "author") ?? Value(e, "creator");
                item.Comments = Value(e, "comments");
                item.PubDate = Value(e, "pubDate") ?? Value(e, "date");

                XElement guid = Child(e, "guid");
                if (guid != null)
                    item.Guid = new RssGuid() { IsPermaLink = (string)guid.Attribute("isPermaLink"), Text = guid.Value.Trim() };

                List<RssCategory> categories = e.Elements().Where(x => x.Name.LocalName == "category")
                    .Select(x => new RssCategory() { Text = x.Value.Trim() }).ToList();
                if (categories.Count > 0)
                    item.Categories = categories;

                items.Add(item);
            }
            doc.Channel.Items = items;

            return doc;
        }

        /// <summary>
        /// Writes the document; values that are null are left out.
        /// </summary>
        public string ToXml(DocumentType type)
        {
            XElement channel = new XElement("channel");
            if (Channel != null)
            {
                Add(channel, "title", Channel.Title);
                Add(channel, "link", Channel.Link);
                Add(channel, "description", Channel.Description);
                Add(channel, "language", Channel.Language);
                Add(channel, "generator", Channel.Generator);
                Add(channel, "ttl", Channel.TimeToLive);

                if (Channel.Items != null)
                {
                    foreach (RssItem item in Channel.Items)
                    {
                        XElement e = new XElement("item");
                        Add(e, "title", item.Title);
                        Add(e, "link", item.Link);
                        Add(e, "description", item.Description);
                        Add(e, "author", item.Author);
                        Add(e, "comments", item.Comments);
                        Add(e, "pubDate", item.PubDate);
                        if (item.Guid != null)
                        {
                            XElement guid = new XElement("guid", item.Guid.Text);
                            if (item.Guid.IsPermaLink != null)
                                guid.Add(new XAttribute("isPermaLink", item.Guid.IsPermaLink));
                            e.Add(guid);
                        }
                        if (item.Categories != null)
                        {
                            foreach (RssCategory category in item.Categories)
                                Add(e, "category", category.Text);
                        }
                        channel.Add(e);
                    }
                }
            }

            return new XElement("rss", new XAttribute("version", Version ?? "2.0"), channel).ToString();
        }

        private static XElement Child(XElement parent, string name)
        {
            return parent.Elements().FirstOrDefault(e => e.Name.LocalName == name);
        }

        private static string Value(XElement parent, string name)
        {
            XElement e = Child(parent, name);
            return e == null ? null : e.Value.Trim();
        }

        private static void Add(XElement parent, string name, string value)
        {
            if (value != null)
                parent.Add(new XElement(name, value));
        }
    }

    public class RssChannel
    {
        public string Title { get; set; }
        public string Link { get; set; }
        public string Description { get; set; }
        public string Language { get; set; }
        public string Generator { get; set; }

        /// <summary>
        /// Minutes a reader may keep the feed (ttl).
        /// </summary>
        public string TimeToLive { get; set; }

        public IList<RssItem> Items { get; set; }
    }

    public class RssItem
    {
        public string Title { get; set; }
        public string Link { get; set; }
        public string Description { get; set; }
        public string Author { get; set; }

        /// <summary>
        /// The address of the item's comments.
        /// </summary>
        public string Comments { get; set; }

        /// <summary>
        /// The publication date as written in the feed (RFC 822, or W3C for dc:date).
        /// </summary>
        public string PubDate { get; set; }

        public RssGuid Guid { get; set; }
        public IList<RssCategory> Categories { get; set; }

        /// <summary>
        /// PubDate read as a UTC date; the time of reading when the feed gives none or one that
        /// can't be read.
        /// </summary>
        public DateTime PubDateParsed
        {
            get
            {
                DateTimeOffset date;
                if (PubDate != null && DateTimeOffset.TryParse(PubDate, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal, out date))
                    return date.UtcDateTime;
                return DateTime.UtcNow;
            }
        }
    }

    /// <summary>
    /// The unique id of an item; when IsPermaLink is not "false", Text is the item's address.
    /// </summary>
    public class RssGuid
    {
        public string IsPermaLink { get; set; }
        public string Text { get; set; }
    }

    public class RssCategory
    {
        public string Text { get; set; }
    }
}
