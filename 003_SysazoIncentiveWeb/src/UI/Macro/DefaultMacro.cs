/*
 * Rewrites the HTML body of a content item before it is shown. Render parses the body once and
 * passes that same element, along with a shared hasChanged flag, by ref through four passes:
 * wiki-link fixing, wrapping bare flash embeds, turning addwidget/addfeedpackage links into script
 * calls, and adding syntax-highlighter assets. The result goes back to Body, and it is saved
 * through ContentManager only when a pass set hasChanged and the user has write access. ParseToc
 * runs last and expands #TOC# and #SUBPAGES# placeholders. Two passes cast
 * HttpContext.Current.CurrentHandler to Page, so Render needs a live page request.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Xml.Linq;
using System.Xml.XPath;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Configuration;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;
using Sysazo.Incentive.Web.Helper;
using Sysazo.Incentive.Web.UI.Managers;
using System.Text;
using Content = Sysazo.Incentive.Model.Content;

namespace Sysazo.Incentive.Web.UI.Macro
{
    /// <summary>
    /// Represents the default Macro.And is based on the IMacro interface.
    /// </summary>
    public class DefaultMacro : IMacro
    {
        #region IMacro Members

        /// <summary>
        /// Renders the macros on the specified content
        /// and changes the content values when required.
        /// </summary>
        /// <param name="currentContent">The content.</param>
        public void Render(Content currentContent)
        {
            // A null or empty body is left as is: nothing is parsed, saved or expanded, and that
            // includes the placeholders.
            if (string.IsNullOrEmpty(currentContent.Body))
                return;

            bool hasChanged = false;
            // BodyXml is read once here and every pass edits this same element in place, so a
            // later pass sees the anchors and tags that earlier passes rewrote.
            var body = currentContent.BodyXml;

            RenderLinkNotFound(ref body,ref hasChanged,currentContent);
            ParseFlashImage(ref body, ref hasChanged, currentContent);
            ParseAddWidget(ref body, ref hasChanged, currentContent);
            AddCodeHighlighter(ref body, ref hasChanged, currentContent);

            // StripBodyTag drops a leading <body> and a trailing </body> when the serialized
            // element has them, so the display copy holds only the inner markup.
            currentContent.Body = StripBodyTag(body.ToString(SaveOptions.DisableFormatting));

            // When a pass asks for a save, Body is overwritten with the unstripped serialization,
            // replacing the stripped value from the line above, so the stored text keeps any
            // <body> root.
            if (hasChanged)
            {
                //Save the content info.
                currentContent.Body = body.ToString(SaveOptions.DisableFormatting);
                // The update only happens for users with write access; other readers still get the
                // rewritten body for this request, but it is not stored.
                if (ContentManager.HasAccess(currentContent.ID,AccessMask.Write))
                    ContentManager.Update(currentContent,false); //Because there's no intervention of the editor, the modified time should not be changed                                            
            }

            // ParseToc reads BodyXml and Body afresh after the save step, so the table of contents
            // and subpage list are built after Update has been called.
            ParseToc(currentContent);
        }

        /// <summary>
        /// Renders links that link to non-existing articles.
        /// </summary>
        /// <param name="body">The XML of the body.</param>
        /// <param name="hasChanged">Indicates whether the content should be updated via the ContentManager.</param>
        private void RenderLinkNotFound(ref XElement body, ref bool hasChanged, Content currentContent)
        {
            string slug = null;
            string articleName = null;
            Content article = null;

            var linkNotFounds = body.XPathSelectElements("//a");
            foreach (var lnf in linkNotFounds)
            {
                // Only anchors that have an href and whose class is exactly "add" are handled; any
                // other anchor is left alone.
                if (lnf.Attribute("href") == null || lnf.Attribute("class") == null || !lnf.Attribute("class").Value.Equals("add"))
                    continue;

                // A temphref left by an earlier render holds the wiki URL, because href may
                // already point at the editor. It is read and removed, and it is added again below
                // if the target is still missing.
                if (lnf.Attribute("temphref") != null)
                {
                    articleName = GetSlug(lnf.Attribute("temphref").Value);
                    lnf.Attribute("temphref").Remove();
                }
                else
                    articleName = GetSlug(lnf.Attribute("href").Value);

                if (articleName != null)
                {
                    // Names containing % are URL-decoded before slugging, so My%20Page becomes My
                    // Page.
                    if (articleName.IndexOf("%") != -1)
                        articleName = HttpUtility.UrlDecode(articleName);

                    // A null result from ContentManager.Get for the slug means no article exists
                    // under that name yet.
                    slug = ContentManager.GetSlug(articleName, false);
                    article = ContentManager.Get(slug);

                    if (article == null) //It's not an existing article.
                    {
                        // For a missing target, href points to the add-page editor, with the
                        // current page's slug as id and the decoded name as name, and temphref
                        // keeps the wiki URL. hasChanged is not set here, so this affects only the
                        // rendered output.
                        lnf.Attribute("href").SetValue(string.Format("{0}pages/editpage.aspx?id={1}&action=add&name={2}",
                            PathHelper.RootUrl(),
                            currentContent.Slug,
                            articleName));
                        lnf.Add(new XAttribute("temphref", string.Format("{0}wiki/{1}", PathHelper.RootUrl(), slug)));
                    }
                    else // It's an existing article
                    {
                        // For an existing target, href becomes the wiki URL and the add class is
                        // removed, so the anchor no longer matches this pass on later renders.
                        // hasChanged is set so the result is saved.
                        lnf.Attribute("href").SetValue(string.Format("{0}wiki/{1}", PathHelper.RootUrl(), slug));
                        lnf.Attribute("class").Remove();

                        hasChanged = true;
                    }
                }
            }
        }

        /// <summary>
        /// Parses the flash image.
        /// </summary>
        /// <param name="body">The body.</param>
        /// <param name="hasChanged">if set to <c>true</c> [has changed].</param>
        private void ParseFlashImage(ref XElement body, ref bool hasChanged, Content currentContent)
        {
            var flashLinks = body.XPathSelectElements("//embed[@type='application/x-shockwave-flash']");
            foreach (var l in flashLinks)
            {
                // Embeds already inside an object element are skipped, as is an embed that has no
                // parent.
                if (l.Parent != null && l.Parent.Name.ToString().ToLower() != "object")
                {
                    // The wrapper reads width, height and src from the embed, so an embed without
                    // any of them throws here. The embed itself is also included as the wrapper's
                    // last child.
                    var objectTag = new XElement("object",
                            new XAttribute("width", l.Attribute("width").Value),
                            new XAttribute("height", l.Attribute("height").Value),
                            new XAttribute("classid", "clsid:D27CDB6E-AE6D-11cf-96B8-444553540000"),
                            new XElement("param",
                                new XAttribute("name", "movie"),
                                new XAttribute("value", l.Attribute("src").Value)),
                            new XElement("param",
                                new XAttribute("name", "allowFullScreen"),
                                new XAttribute("value", "true")),
                            new XElement("param",
                                new XAttribute("name", "wmode"),
                                new XAttribute("value", "transparent")),
                            l
                        );

                    // ReplaceWith puts the wrapper where the embed was. This pass does not set
                    // hasChanged, so wrapping shows only in the rendered output.
                    l.ReplaceWith(objectTag);
                }
            }
        }

        /// <summary>
        /// Parses the add widget.
        /// </summary>
        /// <param name="body">The body.</param>
        /// <param name="hasChanged">if set to <c>true</c> [has changed].</param>
        private void ParseAddWidget(ref XElement body, ref bool hasChanged, Content currentContent)
        {
            bool addedWidgetTag = false;

            foreach (var l in body.XPathSelectElements("//a"))
            {
                if (l.Attribute("href") != null && (
                    l.Attribute("href").Value.StartsWith("addwidget:")
                    || l.Attribute("href").Value.StartsWith("addfeedpackage:")))
                {
                    // Splitting on ':' gives the scheme in href[0] and the name in href[1]; for
                    // example, addwidget:Clock gives addwidget and Clock. Any further
                    // colon-separated parts are ignored.
                    string[] href = l.Attribute("href").Value.Split(':');
                    l.Attribute("href").SetValue("#");

                    // Any existing onclick is replaced by a call that passes the name first and
                    // the scheme second, both JavaScript-string-encoded. href is set to # above so
                    // the link does not navigate.
                    if (l.Attribute("onclick") != null)
                        l.Attribute("onclick").Remove();
                    l.Add(new XAttribute("onclick", string.Format("return Global_OpenWidgetWindow('{0}', this, event, '{1}');", HttpUtility.JavaScriptStringEncode(href[1]), HttpUtility.JavaScriptStringEncode(href[0]))));
                    addedWidgetTag = true;
                }
            }

            //Load the addwidget control if needed
            Page pg = (Page)HttpContext.Current.CurrentHandler;
            // The addedwidget flag in Page.Items makes sure the addwidget.ascx control is loaded
            // at most once per page, even when several contents are rendered.
            if (!pg.Items.Contains("addedwidget"))
            {
                // Blogs and posts get the control even when their body has no widget link.
                if (addedWidgetTag || currentContent.Type == ContentType.Blog || currentContent.Type == ContentType.Post)
                {
                    // The control is added only if the master page has a control named form;
                    // otherwise the flag stays unset and a later call tries again.
                    Control frm = pg.Master.FindControl("form");
                    if (frm != null)
                    {
                        frm.Controls.Add(pg.LoadControl("~/controls/addwidget.ascx"));
                        pg.Items.Add("addedwidget", true);
                    }
                }
            }
        }

        /// <summary>
        /// Add code highlighter
        /// </summary>
        /// <param name="body">The body.</param>
        /// <param name="hasChanged">if set to <c>true</c> [has changed].</param>
        /// <param name="currentContent">Current Content</param>
        private void AddCodeHighlighter(ref XElement body, ref bool hasChanged, Content currentContent)
        {
            // Only the first pre element is checked, and any class attribute on it, whatever its
            // value, triggers the highlighter assets.
            var pre = body.XPathSelectElement("//pre");
            if (pre != null && pre.Attribute("class") != null)
            {
                Page pg = (Page)HttpContext.Current.CurrentHandler;
                string text = string.Format(@"
<link type=""text/css"" rel=""stylesheet"" href=""{0}theme/default/highlighter/shCore.css"" />
<link type=""text/css"" rel=""stylesheet"" href=""{0}theme/default/highlighter/shThemeDefault.css"" />
<script type=""text/javascript"" src=""{0}controls/scripts/highlighter/shCore.js""></script> 
<script type=""text/javascript"" src=""{0}controls/scripts/highlighter/shBrushCpp.js""></script>  
<script type=""text/javascript"" src=""{0}controls/scripts/highlighter/shBrushCSharp.js""></script>  
<script type=""text/javascript"" src=""{0}controls/scripts/highlighter/shBrushCss.js""></script>  
<script type=""text/javascript"" src=""{0}controls/scripts/highlighter/shBrushJava.js""></script>  
<script type=""text/javascript"" src=""{0}controls/scripts/highlighter/shBrushJScript.js""></script>
<script type=""text/javascript"" src=""{0}controls/scripts/highlighter/shBrushPhp.js""></script>  
<script type=""text/javascript"" src=""{0}controls/scripts/highlighter/shBrushSql.js""></script>  
<script type=""text/javascript"" src=""{0}controls/scripts/highlighter/shBrushVB.js""></script>  
<script type=""text/javascript"" src=""{0}controls/scripts/highlighter/shBrushXml.js""></script>
<script type=""text/javascript"">
    SyntaxHighlighter.config.stripBrs = true; 
    SyntaxHighlighter.all();
</script>
", PathHelper.RootUrl());
                // The literal is inserted before the last control already in the page header
                // instead of being appended after it.
                pg.Header.Controls.AddAt(pg.Header.Controls.Count - 1, new Literal { Text = text });
            }
        }

        private void ParseToc(Content currentContent)
        {
            var body = currentContent.BodyXml;

            // The #TOC# test uses the Body string, while headings are read from the element parsed
            // just above.
            if (currentContent.Body.Contains("#TOC#"))
            {
                int headType = 0;
                int index = 0;
                var toc = new StringBuilder();

                toc.Append("<ul id=\"toc\" class=\"toc tags\">");
                // Headings are visited in document order; an empty heading gets no id, number or
                // back link.
                foreach (var h in body.XPathSelectElements("//h1 | //h2 | //h3 | //h4 | //h5 | //h6"))
                {
                    if (!string.IsNullOrEmpty(h.Value))
                    {
                        // headType becomes the number in the list item's toc class, so an h3 gives
                        // class toc3.
                        switch (h.Name.LocalName.ToLower())
                        {
                            case "h1": headType = 1; break;
                            case "h2": headType = 2; break;
                            case "h3": headType = 3; break;
                            case "h4": headType = 4; break;
                            case "h5": headType = 5; break;
                            case "h6": headType = 5; break;
                        }

                        // index counts only non-empty headings, so ids run toc1, toc2 and so on
                        // without gaps; the second such heading gets id toc2 and the link #toc2.
                        index++;
                        h.Add(new XAttribute("id", "toc" + index.ToString()));
                        toc.Append("<li class=\"toc" + headType + "\"><a href=\"#toc" + index.ToString() + "\">"
                            + HttpUtility.HtmlEncode(h.Value) + "</a></li>");

                        // Each heading gets an appended anchor to #toc, the id of the generated
                        // list, labelled with the Up resource string.
                        var topLink = new XElement("a");
                        topLink.Add(new XAttribute("href", "#toc"));
                        topLink.Add(new XAttribute("class", "top"));
                        topLink.SetValue(GlobalizationManager.GetString("Up"));

                        h.Add(topLink);
                    }
                }
                toc.Append("</ul>");

                // The placeholder is replaced in the reserialized element, so the added ids and
                // back links reach the output; with no headings, #TOC# is simply removed.
                if (index > 0)
                    currentContent.Body = body.ToString(SaveOptions.DisableFormatting).Replace("#TOC#", toc.ToString());
                else //no headings
                    currentContent.Body = body.ToString(SaveOptions.DisableFormatting).Replace("#TOC#", string.Empty);
            }

            if (currentContent.Body.Contains("#SUBPAGES#"))
            {
                var subpages = new StringBuilder();

                // Only direct children (Deep is false) of type Article are listed.
                var query = new Query
                {
                    ParentID = currentContent.ID,
                    Deep = false,
                    ContentType = ContentType.Article
                };

                var subList = ContentManager.Search(query);
                // With no children, the placeholder is replaced by an empty string.
                if (subList.ItemCount > 0)
                {
                    subpages.Append("<ul class=\"toc sub\">");
                    // Each URL is attribute-encoded and each title HTML-encoded before it is
                    // written into the list.
                    foreach (Content sub in (List<Content>)subList)
                        subpages.Append(string.Format("<li><a href=\"{0}\">{1}</a></li>",HttpUtility.HtmlAttributeEncode(sub.Url), HttpUtility.HtmlEncode(sub.Title)));
                    subpages.Append("</ul>");
                }

                currentContent.Body = currentContent.Body.Replace("#SUBPAGES#", subpages.ToString());
            }
        }

        /// <summary>
        /// Gets the slug.
        /// </summary>
        /// <param name="url">The URL.</param>
        /// <returns></returns>
        private string GetSlug(string url)
        {
            //Strip the root URL from the URL if needed.
            if (url.ToLower().IndexOf(IncentiveConfiguration.Current.RootUrl.ToLower()) == 0)
                url = url.ToLower().Replace(IncentiveConfiguration.Current.RootUrl.ToLower(), "");

            //Strip the application URL from the URL if needed.
            if (url.ToLower().StartsWith(IncentiveConfiguration.Current.ApplicationPath.ToLower())
                && !IncentiveConfiguration.Current.ApplicationPath.Equals("/"))
                url = url.ToLower().Replace(IncentiveConfiguration.Current.ApplicationPath.ToLower(), "");

            //Insert slash for the slug.
            if (!url.StartsWith("/"))
                url = "/" + url;

            // After stripping, /wiki/My-Page splits into "", "wiki" and "My-Page", so parts[2] is
            // the segment after the first path part. Fewer than three parts returns null, and the
            // caller then skips that link.
            var parts = url.Split('/');
            if (parts.Length < 3)
                return null;

            return parts[2];
        }

        /// <summary>
        /// Each tag is removed only if present; null or empty input gives an empty string. The
        /// counts 6 and 7 are the lengths of &lt;body&gt; and &lt;/body&gt;.
        /// </summary>
        private string StripBodyTag(string body)
        {
            if (string.IsNullOrEmpty(body))
                return "";

            if (body.StartsWith("<body>"))
                body = body.Remove(0, 6);
            if (body.EndsWith("</body>"))
                body = body.Remove(body.Length - 7, 7);

            return body;
        }

        #endregion
    }
}
