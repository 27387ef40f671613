/*
 * Sends the queued outgoing linkbacks. Execute walks the queue, updates Status as it goes and
 * hands each item to Send. Whether Send succeeds or throws, the exception is logged and the item
 * is dropped from the queue. Send fetches the target page and uses the pingback address found
 * there. Only when no pingback address is found does it post a trackback form, if the page names a
 * trackback address.
 */
using System;
using System.Collections.Specialized;
using System.Net;
using System.Security;
using System.Text;
using System.Text.RegularExpressions;
using Sysazo.Incentive.Data;
using Sysazo.Incentive.Model;

namespace Sysazo.Incentive.Logic
{
    /// <summary>
    /// Job of the job manager: sends each queued linkback to its target and removes it from the
    /// queue. A target that advertises a pingback server (X-Pingback header or link
    /// rel="pingback") gets a pingback, one whose page names a trackback:ping address gets a
    /// trackback; other targets get nothing.
    /// </summary>
    public class LinkBackJob : IJob
    {
        /// <summary>
        /// Captures the whole link tag, whatever the attribute order. Href then reads the address
        /// from that tag alone, so rel may come before or after href.
        /// </summary>
        static readonly Regex PingbackLink = new Regex(@"<link\s[^>]*rel\s*=\s*[""']?pingback[""']?[^>]*>", RegexOptions.IgnoreCase);
        static readonly Regex Href = new Regex(@"href\s*=\s*[""']([^""']+)[""']", RegexOptions.IgnoreCase);
        static readonly Regex TrackbackPing = new Regex(@"trackback:ping\s*=\s*[""']([^""']+)[""']", RegexOptions.IgnoreCase);

        private string status = "Idle";

        public string Status
        {
            get { return status; }
        }

        public void TimerStart()
        {
        }

        public void Execute()
        {
            var queue = LinkBackAccess.GetQueue();
            int count = 0;

            foreach (LinkBackQueue item in queue)
            {
                status = String.Format("Sending {0} of {1}", ++count, queue.Count);
                try
                {
                    Send(item);
                }
                catch (Exception e)
                {
                    LogManager.Log("Linkback to " + item.TargetUrl + " failed.", e);
                }
                // Runs after the catch, so a failing target is logged once and not retried on a
                // later run.
                LinkBackAccess.RemoveFromQueue(item.ID);
            }

            status = "Idle";
        }

        /// <summary>
        /// Sends the linkback that the target page asks for, if any; a refusal of the target
        /// throws.
        /// </summary>
        private static void Send(LinkBackQueue item)
        {
            string html;
            string pingback;
            using (WebClient client = new WebClient())
            {
                html = client.DownloadString(item.TargetUrl);
                // Read before the client is disposed; a header value wins over any link element in
                // the page.
                pingback = client.ResponseHeaders["X-Pingback"];
            }

            if (String.IsNullOrEmpty(pingback))
            {
                Match link = PingbackLink.Match(html);
                // HtmlDecode turns entities such as &amp; in the address back into plain
                // characters before it is posted to.
                if (link.Success && Href.IsMatch(link.Value))
                    pingback = WebUtility.HtmlDecode(Href.Match(link.Value).Groups[1].Value);
            }

            if (!String.IsNullOrEmpty(pingback))
            {
                // XML-RPC call with the source address (this content) first and the target second;
                // Escape keeps characters such as & or < in the addresses from breaking the XML.
                string request = String.Format(@"<?xml version=""1.0""?>
<methodCall><methodName>pingback.ping</methodName><params>
<param><value><string>{0}</string></value></param>
<param><value><string>{1}</string></value></param>
</params></methodCall>", SecurityElement.Escape(item.AbsoluteUrl), SecurityElement.Escape(item.TargetUrl));

                using (WebClient client = new WebClient())
                {
                    client.Headers[HttpRequestHeader.ContentType] = "text/xml";
                    string response = Encoding.UTF8.GetString(client.UploadData(pingback, Encoding.UTF8.GetBytes(request)));
                    // Any reply without a fault element counts as accepted.
                    if (response.Contains("<fault>"))
                        throw new WebException("Pingback refused: " + response);
                }
                // Returning here means a target that takes pingbacks never also gets a trackback.
                return;
            }

            Match trackback = TrackbackPing.Match(html);
            if (trackback.Success)
            {
                NameValueCollection form = new NameValueCollection();
                form["title"] = item.Title;
                form["excerpt"] = item.Excerpt;
                form["url"] = item.AbsoluteUrl;
                form["blog_name"] = item.BlogName;

                using (WebClient client = new WebClient())
                {
                    string response = Encoding.UTF8.GetString(client.UploadValues(WebUtility.HtmlDecode(trackback.Groups[1].Value), form));
                    // Only a reply containing error code 0 counts as accepted; anything else,
                    // including an empty reply, throws and is logged by Execute.
                    if (!response.Contains("<error>0</error>"))
                        throw new WebException("Trackback refused: " + response);
                }
            }
        }
    }
}
