/*
 * Receives trackback pings sent by HTTP POST and records them as Trackback LinkBack entries. Each
 * entry is attached to the content whose numeric id is in the query string. When the
 * general.enabletrackback setting is not 1, every request gets 503, and requests other than POST
 * are redirected to the site's default page. A POST must carry a url form field naming a page that
 * links to the content. The handler then inserts a new LinkBack or refreshes the stored one, and
 * answers with the small XML document built by SendResponse.
 */
using System;
using System.Web;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;

namespace Sysazo.Incentive.Web.Handlers
{

    public class TrackbackHandler: IHttpHandler
    {
        /// <summary>
        /// Returning true lets ASP.NET reuse the instance; the class has no fields, so requests
        /// share no state through it.
        /// </summary>
        public bool IsReusable
        { get { return true; } }
        
        public TrackbackHandler()
        {
        }

        public void ProcessRequest(HttpContext context)
        {
            bool enableTrackback = SettingsManager.Get("general.enabletrackback", "0") == "1";
            if (!enableTrackback)
            {
                context.Response.StatusCode = 503;
                context.Response.Status = "503 Service Unavailable";
                context.Response.End();
                return;
            }
            if (context.Request.HttpMethod == "POST")
            {
                string title = context.Request.Form["title"];         // Title of referencing content (MAY be empty or null)
                string excerpt = context.Request.Form["excerpt"];       // Excerpt from blog content (MAY be empty or null)
                string url = context.Request.Form["url"];          // URL of document containing link
                string blog_name = context.Request.Form["blog_name"];    // Name of document containing link (MAY be empty or null)

                // A missing or empty url skips all lookups and is answered with an error response.
                if (url != null && url.Length > 0)
                {
                    // A missing or non-numeric id makes int.Parse throw, and the outer catch turns
                    // that into a generic error response.
                    try
                    {
                        //
                        // Locate the relevant content
                        //
                        int contentId = int.Parse(context.Request.QueryString["id"]);
                        Content content = ContentManager.Get(contentId);
                        // When no content has this id, neither branch writes a response body.
                        if (content != null)
                        {
                            // Any exception while fetching or checking the source page is answered
                            // with a bare 404 rather than the XML error format.
                            try
                            {
                                //
                                // Check that the linking document contains the link we are expecting
                                //
                                if (LinkBackManager.SourceContainsTarget(url, content.Url) == false)
                                {
                                    SendResponse(context, "Sorry couldn't find a relevant link in " + url);
                                    return;
                                }
                            }
                            catch (Exception)
                            {
                                context.Response.StatusCode = 404;
                                context.Response.End();
                                return;
                            }
                            //
                            // It is all okay, so construct our payload
                            //
                            LinkBack reference = LinkBackManager.GetByUrl(content.ID, url);
                            // Unlike pingbacks, a repeat trackback from the same url is not
                            // rejected; the existing entry's title, excerpt and blog name are
                            // replaced with the new values.
                            if (reference == null)
                            {
                                reference = new LinkBack();
                                reference.ContentID = contentId;
                                reference.Type = LinkBackType.Trackback;
                                reference.Title = title;
                                reference.Excerpt = excerpt;
                                reference.SourceUrl = url;
                                reference.BlogName = blog_name;

                                LinkBackManager.Insert(reference);
                            }
                            else
                            {
                                reference.Title = title;
                                reference.Excerpt = excerpt;
                                reference.BlogName = blog_name;
                                LinkBackManager.Update(reference);
                            }

                            // A null message produces the success document with error 0.
                            SendResponse(context, null);
                            return;
                        }
                    }
                    catch (Exception)
                    {
                        SendResponse(context, "Unable to process the trackback request.");
                    }
                }
                else
                {
                    SendResponse(context, "No url given.");
                }
            }
            else
            {
                //
                // Throw back at the user
                //
                context.Response.Redirect("~/default.aspx");
            }
        }
        
        //
        // Send back the appropriate XML
        //
        private static void SendResponse(HttpContext context, string errorMessage)
        {
            // Success writes error 0. Any non-empty message writes error 1 with the message
            // HTML-encoded, so characters such as < and & stay valid inside the XML.
            if (String.IsNullOrEmpty(errorMessage))
            {
                context.Response.Write("<?xml version=\"1.0\" encoding=\"iso-8859-1\"?><response><error>0</error></response>");
            }
            else
            {
                context.Response.Write("<?xml version=\"1.0\" encoding=\"iso-8859-1\"?><response><error>1</error><message>" + HttpUtility.HtmlEncode(errorMessage) + "</message></response>");
            }
        }
    }
}
