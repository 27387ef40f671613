/*
 * Builds an RSS 2.0 feed from query string values. The action value chooses where items come from:
 * a content item's revisions, its package feed items, or a ContentManager.Search over articles,
 * posts, comments or files. The target value and an optional id set the channel's title and link,
 * and can further narrow the search. PopulateRss fills the Rss document supplied by
 * RssHttpHandlerBase. ResolveUrl turns content-relative URLs into absolute ones on the current
 * host, and CreateRssItem maps each result into an RssItem.
 */
using System;
using System.Web;
using System.Collections.Generic;
using Sysazo.Incentive.Model;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Configuration;
using Sysazo.Incentive.Extensions;
using Sysazo.Incentive.Web.UI.Managers;
using Sysazo.Incentive.Rss;

namespace Sysazo.Incentive.Web.Handlers
{
    public class RssHandler : RssHttpHandlerBase<RssDocument>
    {
        /// <summary>
        /// rssName and userName are not read; all input comes from the query string.
        /// </summary>
        protected override void PopulateRss(string rssName, string userName)
        {
            List<RssItem> items = new List<RssItem>();
            string link, route, description, body;
            int totalRecords = 0;
            string action = Context.Request.QueryString["action"];
            string target = Context.Request.QueryString["target"];
            string searchQuery = Context.Request.QueryString["q"];
            Content rootContent = null;
            Context.Response.ContentType = "application/rss+xml";

            // Without an action the method returns before a channel is created, leaving only the
            // content type set.
            if (action == null)
            {
                return;
            }

            Rss.Channel = new RssChannel();
            Rss.Version = "2.0";
            Rss.Channel.Generator = "Incentive";
            Rss.Channel.Language = "en";
            Rss.Channel.TimeToLive = "10";

            // With no id, the channel describes a whole space chosen by target: search, blog, or
            // wiki for any other value.
            if (String.IsNullOrEmpty(Context.Request.QueryString["id"]))
            {
                switch (target)
                {
                    case "search":
                        // The localized RssSearchResultQuery string is used as a format string,
                        // with the search text as its {0} argument.
                        Rss.Channel.Title = string.Format(GlobalizationManager.GetString("RssSearchResultQuery"), searchQuery);
                        Rss.Channel.Link = string.Format("{0}search?q={1}", IncentiveConfiguration.Current.RootUrl, searchQuery);
                        break;
                    case "blog":
                        Rss.Channel.Title = GlobalizationManager.GetString("BlogSpace");
                        Rss.Channel.Link = string.Format("{0}blog", IncentiveConfiguration.Current.RootUrl);
                        break;
                    default:
                        Rss.Channel.Title = GlobalizationManager.GetString("WikiCentral");
                        Rss.Channel.Link = string.Format("{0}wiki", IncentiveConfiguration.Current.RootUrl);
                        break;
                }
            }
            else
            {
                // The id value is passed to ContentManager.Get as a string. If nothing is found,
                // the method returns after the channel is created but before items are assigned.
                rootContent = ContentManager.Get(Context.Request.QueryString["id"]);
                if (rootContent == null)
                {
                    return;
                }
                else
                {
                    Rss.Channel.Title = rootContent.Title;
                    Rss.Channel.Link = ResolveUrl(rootContent.RelativeUrl);
                    // The channel description is the root content's body with tags stripped,
                    // shortened by Ellipsis with a limit of 200.
                    Rss.Channel.Description = rootContent.Body.StripTags().Ellipsis(200);
                }
            }
            switch (action)
            {
                // Takes the first page of 10 revisions of the root content; each item links to the
                // content's info page for that revision number.
                case "revisions":
                    foreach (Revision rev in ContentManager.GetRevisions(rootContent.ID, 0, 10, out totalRecords))
                    {
                        description = rev.Body.StripTags().Ellipsis(200);
                        items.Add(CreateRssItem(string.Format("{0}/info/{1}", ResolveUrl(rootContent.RelativeUrl), rev.Version), 
                            string.Format("Revision {0} of {1}", rev.Version, rev.Title), rev.Created.ToString("r"), description, null, null, rev.CreatedName));
                    }
                    break;
                case "feeds":
                    // Lists the first 20 feed items of the root content, linking to each item's
                    // own URL, with an empty comments link and an empty author.
                    foreach (FeedItem feed in FeedManager.GetFeedItemsByPackage(rootContent.ID, 0, 20, ref totalRecords))
                    {
                        items.Add(CreateRssItem(feed.ItemUrl, feed.Title, feed.Published.ToString("r"), feed.Body, "", null, ""));
                    }
                    break;
                default:

                    IList<SortItem> sortItems = new List<SortItem>();
                    Query query = new Query();

                    // Every search-based feed is sorted newest-modified first and limited to the
                    // first page of 10.
                    sortItems.Add(new SortItem(SortColumn.Modified, SortDirection.Descending));

                    // The action sets the base content type and space, and an unknown action
                    // leaves the Query defaults in place. all removes the Comment flag from
                    // ContentType.All, so comments are excluded.
                    switch (action)
                    {
                        case "all":
                            query.ContentType = ContentType.All & ~ContentType.Comment;
                            query.Space = Space.All;
                            break;
                        case "files":
                            query.ContentType = ContentType.File;
                            break;
                        case "comments":
                            query.ContentType = ContentType.Comment;
                            break;
                        case "blog":
                            query.ContentType = ContentType.Post | ContentType.Article;
                            query.Space = Space.Blog;
                            break;
                        case "wiki":
                            query.ContentType = ContentType.Article;
                            query.Space = Space.Wiki;
                            break;
                    }

                    if (!String.IsNullOrEmpty(searchQuery))
                    {
                        query.Text = searchQuery;
                    }
                    // deep is true only when the parameter is exactly 1; any other value, or no
                    // value, gives false.
                    query.Deep = Context.Request.QueryString["deep"] == null || !Context.Request.QueryString["deep"].Equals("1") ? false : true;
                    if (rootContent != null)
                    {
                        // With an id, results are restricted to children of the root content.
                        query.ParentID = rootContent.ID;
                    }
                    query.PageIndex = 0;
                    query.PageSize = 10;
                    query.SortItems = sortItems;
                   // target is applied after action and can overwrite it. blog and post force the
                   // Blog space and narrow all to articles only, and wiki forces the Wiki space.
                   // search and any other target keep what action set.
                   switch (target)
                   {
                       case "search":
                           break;
                       case "blog":
                       case "post":
                           query.Space = Space.Blog;
                           if (action == "all") 
                           {
                               query.ContentType = ContentType.Article;
                           }
                           else 
                           {
                               if (action == "comments")
                               {
                                    query.ContentType = ContentType.Comment;
                               }
                           }
                           break;
                       case "wiki":
                           query.Space = Space.Wiki;
                           break;
                   }

                    foreach (var item in ContentManager.Search(query))
                    {
                        link = item.RelativeUrl;
                        if (item.Type == ContentType.File)
                        { 
                            link = ResolveUrl(item.RelativeUrl);
                        }
                        else
                        {
                            link = ResolveUrl(item.RelativeUrl);
                        }

                        // Comments and files get no comments link; other items point at
                        // link#comments.
                        if (item.Type == ContentType.Comment || item.Type == ContentType.File)
                        {
                            route = null;
                        }
                        else
                        {
                            route = string.Format("{0}#comments", link);
                        }

                        // For comments, the item title is the stripped body shortened with a limit
                        // of 100; other types use their Title.
                        if (item.Type == ContentType.Comment)
                        {
                            body = item.Body.StripTags().Ellipsis(100);
                        }
                        else
                        {
                            body = item.Title;
                        }

                        description = item.Body.StripTags().Ellipsis(250);

                        // Blog and post feeds date items by creation and credit the creator; other
                        // feeds use the last modification and its author.
                        if (target == "blog" || target == "post")
                        {
                            items.Add(CreateRssItem(link, body, item.Created.ToString("r"), description, route, item.Tags, item.CreatedName));
                        }
                        else
                        {
                            items.Add(CreateRssItem(link, body, item.Modified.ToString("r"), description, route, item.Tags, item.ModifiedName));
                        }
                    }
                    break;
            }

            // Items are attached only here at the end, so the early returns above leave Items
            // unset.
            Rss.Channel.Items = items;
        }

        private string ResolveUrl(string url)
        {
            if (url.StartsWith("~"))
            {
                url = System.Web.VirtualPathUtility.ToAbsolute(url);
            }
            return string.Format("{0}://{1}{2}",
                Context.Request.Url.Scheme,
                Context.Request.Url.Authority,
                url);
        }

        /// <summary>
        /// Creates an item in the RSS feed
        /// </summary>
        /// <param name="url">A web parsable URL to a relevent resource / the link.</param>
        /// <param name="title">The title.</param>
        /// <param name="description">The description.</param>
        /// <param name="pubDate">The designated datetime published to the feed</param>
        /// <param name="commentUrl">A web parsable URL to a comment</param>
        /// <param name="tags">The associated tags if any.</param>    
        /// <returns>An RSS item</returns>
        private RssItem CreateRssItem(string url, string title, string pubDate, string description, string commentUrl, IList<string> tags, string author)
        {
            RssItem item = new RssItem();
            item = new RssItem();
            item.Title = title;
            item.PubDate = pubDate;
            item.Description = description;
            item.Link = url;
            item.Author = author;
            item.Comments = commentUrl;
            // Categories are set only when there is at least one tag, so a null or empty list
            // leaves item.Categories untouched.
            if (tags != null && tags.Count > 0)
            {
                List<RssCategory> categories = new List<RssCategory>();
                foreach (string tag in tags)
                {
                    categories.Add(new RssCategory() { Text = tag });
                }
                item.Categories = categories;
            }
            return item;
        }
    }
}
