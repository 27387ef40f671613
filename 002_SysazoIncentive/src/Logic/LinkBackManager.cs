using System;
using System.Collections.Generic;
using System.Net;
using System.Text.RegularExpressions;
using System.Web;

using Sysazo.Incentive.Data;
using Sysazo.Incentive.Extensions;
using Sysazo.Incentive.Model;

namespace Sysazo.Incentive.Logic
{
    /// <summary>
    /// Handles linkbacks: the pingbacks and trackbacks other sites send to content, and the
    /// queue of those that content sends to the sites it links to.
    /// </summary>
    public static class LinkBackManager
    {
        static readonly Regex TitleElement = new Regex(@"<title[^>]*>(.*?)</title>", RegexOptions.IgnoreCase | RegexOptions.Singleline | RegexOptions.Compiled);
        static readonly Regex ExternalLink = new Regex(@"<a\s[^>]*href\s*=\s*[""']?(https?://[^""'\s>]+)", RegexOptions.IgnoreCase | RegexOptions.Compiled);

        public static IList<LinkBack> GetByContent(int contentID)
        {
            return LinkBackAccess.GetByContent(contentID);
        }

        /// <summary>
        /// The linkback that the source address sent to the content; null when none.
        /// </summary>
        public static LinkBack GetByUrl(int contentID, string sourceUrl)
        {
            return LinkBackAccess.GetByUrl(contentID, sourceUrl);
        }

        /// <summary>
        /// Stores a received linkback, stamped now unless it carries a time.
        /// </summary>
        public static bool Insert(LinkBack linkBack)
        {
            if (linkBack.Created == DateTime.MinValue)
                linkBack.Created = DateTime.UtcNow;

            return LinkBackAccess.Insert(linkBack);
        }

        public static bool Update(LinkBack linkBack)
        {
            return LinkBackAccess.Update(linkBack);
        }

        public static bool SourceContainsTarget(string sourceUrl, string targetUrl)
        {
            string title, excerpt;
            return SourceContainsTarget(sourceUrl, targetUrl, out title, out excerpt);
        }

        /// <summary>
        /// Fetches the source page and tells whether it links to the target address. Title gets
        /// the page's title, excerpt the text around the link (both empty when not found).
        /// </summary>
        public static bool SourceContainsTarget(string sourceUrl, string targetUrl, out string title, out string excerpt)
        {
            title = string.Empty;
            excerpt = string.Empty;

            string html;
            using (WebClient client = new WebClient())
            {
                client.Headers.Add("user-agent", "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.2; .NET CLR 1.0.3705;)");
                html = client.DownloadString(sourceUrl);
            }

            int position = html.IndexOf(targetUrl, StringComparison.OrdinalIgnoreCase);
            if (position < 0)
                return false;

            Match match = TitleElement.Match(html);
            if (match.Success)
                title = HttpUtility.HtmlDecode(match.Groups[1].Value.StripTags()).Trim();

            int start = Math.Max(0, position - 300);
            string around = html.Substring(start, Math.Min(html.Length, position + 300) - start);
            // Cut off broken tags at both ends before the tags are stripped.
            if (around.IndexOf('>') >= 0) around = around.Substring(around.IndexOf('>') + 1);
            if (around.LastIndexOf('<') >= 0) around = around.Substring(0, around.LastIndexOf('<'));
            excerpt = Regex.Replace(HttpUtility.HtmlDecode(around.StripTags()), @"\s+", " ").Trim().Ellipsis(200);

            return true;
        }

        /// <summary>
        /// Queues a linkback to each other site the content's body links to, once per address.
        /// </summary>
        public static void SendLinkBacks(Content content)
        {
            if (string.IsNullOrEmpty(content.Body))
                return;

            string root = Configuration.IncentiveConfiguration.Current.RootUrl;

            foreach (Match match in ExternalLink.Matches(content.Body))
            {
                string targetUrl = HttpUtility.HtmlDecode(match.Groups[1].Value);
                if (targetUrl.StartsWith(root, StringComparison.OrdinalIgnoreCase) || LinkBackAccess.GetQueueByUrl(content.ID, targetUrl) != null)
                    continue;

                LinkBackAccess.Insert(new LinkBackQueue()
                {
                    ContentID = content.ID,
                    TargetUrl = targetUrl,
                    Title = content.Title,
                    AbsoluteUrl = content.AbsoluteUrl,
                    BlogName = content.Parent != null ? content.Parent.Title : content.Title,
                    Excerpt = (content.Summary ?? content.Body).StripTags().Ellipsis(200)
                });
            }
        }
    }
}
