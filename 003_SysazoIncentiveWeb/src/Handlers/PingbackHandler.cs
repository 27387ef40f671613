/*
 * Implements the XML-RPC pingback.ping call, which works only when the general.enablepingback
 * setting is 1. It checks that the source page links to the target and resolves the target URL to
 * a post or wiki content item. It then records one Pingback LinkBack per source URL. Each
 * rejection is reported as an XmlRpcFaultException carrying a numeric code.
 */
using System;
using CookComputing.XmlRpc;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;
using Sysazo.Incentive;

namespace Sysazo.Incentive.Web.Handlers
{
    public class PingbackHandler: XmlRpcService
    {
        [XmlRpcMethod("pingback.ping", Description = "Pingback server implementation")]
        public string Ping(string sourceURI, string targetURI)
        {
            bool enablePingback = SettingsManager.Get("general.enablepingback", "0") == "1";
            if (!enablePingback)
            {
                throw new XmlRpcFaultException(0,
                                               "Service not enabled.");
            }
            //
            //   Check that we have a valid URI for source and target
            //
            Uri sourceUri = ParseUri(sourceURI);
            Uri targetUri = ParseUri(targetURI);
            string title = string.Empty;
            string excerpt = string.Empty;
            Content content = null;
            // SourceContainsTarget also fills title and excerpt from the source page, and these
            // are stored on the new LinkBack.
            if (sourceUri == null ||
                targetUri == null ||
                LinkBackManager.SourceContainsTarget(sourceUri.ToString(), targetUri.ToString(), out title, out excerpt) == false)
            {
                throw new XmlRpcFaultException(17,
                                               "Not a valid link.");
            }

            // The slug is the last path segment, and the segment before it must be post or wiki.
            // For example, .../post/my-entry looks up my-entry, while any other parent segment
            // leaves content null and ends in fault 0.
            string[] final = targetUri.ToString().Split('/');
            if (final.Length > 2)
            {
                if (final[final.Length - 2] == "post" || final[final.Length - 2] == "wiki")
                {
                    string slug = final[final.Length - 1];
                    content = ContentManager.Get(slug);
                }
            }
            else
            {
                throw new XmlRpcFaultException(33,
                                               "The specified target URI cannot be used as a target.");
            }
            if (content == null)
            {
                throw new XmlRpcFaultException(0,
                                               "No content slug found in target url.");
            }
            else
            {
                LinkBack reference = LinkBackManager.GetByUrl(content.ID, sourceUri.ToString());
                // A second pingback from the same source URL for the same content is rejected with
                // fault 48 instead of being stored again.
                if (reference == null)
                {
                    reference = new LinkBack();
                    reference.ContentID = content.ID;
                    reference.Type = LinkBackType.Pingback;
                    reference.Title = title;
                    reference.Excerpt = excerpt;
                    reference.SourceUrl = sourceUri.ToString();
                    LinkBackManager.Insert(reference);
                }
                else
                {
                    throw new XmlRpcFaultException(48,
                                               "The pingback has already been registered. ");
                }
            }
            return "thanks for the pingback on " + sourceURI;
        }
        /// <summary>
        /// Returns null instead of throwing when the Uri constructor rejects the string, so the
        /// caller can report fault 17.
        /// </summary>
        private Uri ParseUri(string url)
        {
            Uri myUri;
            try
            {
                myUri = new Uri(url);
            }
            catch
            {
                return null;
            }
            return myUri;
        }
    }
}
