/*
 * Static helpers for web pages. They count page views once per session, turn search form values
 * into a Query, and add RSS and meta tags to a page header. They also copy access rules to child
 * content and read a sort order string. The class keeps no state of its own: IncrementViews stores
 * its per-session list in ASP.NET session state, and the other methods read from or write to
 * ContentManager, SettingsManager or the Page they are given.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using Sysazo.Incentive.Model;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Extensions;

namespace Sysazo.Incentive.Web.Helper
{
    public class ContentHelper
    {

        /// <summary>
        /// Increments the pageviews if neccessary
        /// </summary>
        /// <remarks>Pageviews will only increment to same page within the same session, so clicking F5 wont shoot it up</remarks>
        /// <param name="ID">The ID of the content.</param>
        public static bool IncrementViews(int ID)
        {
            // The session entry holds the list of content IDs already counted for this visitor,
            // and the same list object is added to across requests.
            const string sessionName = "incentivepageviews";
            if (HttpContext.Current != null)
            {
                // Look up session for viewed articles
                IList<int> viewed = null;
                if (HttpContext.Current.Session[sessionName] == null)
                {
                    viewed = new List<int>();
                    HttpContext.Current.Session[sessionName] = viewed;
                }
                else
                {
                    viewed = (IList<int>)HttpContext.Current.Session[sessionName];
                }
                // Only the first view of an ID within a session reaches
                // ContentManager.IncrementViews and returns its result; repeat views return true
                // without counting.
                if (!viewed.Contains(ID))
                {
                    viewed.Add(ID);
                    HttpContext.Current.Session[sessionName] = viewed;
                    return ContentManager.IncrementViews(ID);
                }
            }
            else
            {
                // Outside a web request there is no session to check, so every call is counted.
                return ContentManager.IncrementViews(ID);
            }
            return true;
        }

        public static Query PrepareSearch(string searchQuery, string parent, string filter, string fromDate)
        {
            Query query = new Query();
            DateTime? fromDateValue = null;
            Content parentContent = null;
            ContentType contentType = GetFilter(filter);

            // string.Format turns a null parent into an empty string, which the switch below
            // treats like all.
            parent = string.Format("{0}", parent);

            // fromDate has the form amount-unit: 7-d gives now minus 7 days, and 3-m gives now
            // minus 3 months, because a minus sign is put before the amount ahead of
            // Convert.ToInt32. An unknown unit leaves the value null, and a non-numeric amount is
            // caught and also gives null.
            if (!string.IsNullOrEmpty(fromDate) && fromDate.Split('-').Length >= 2)
            {
                try
                {
                    switch (fromDate.Split('-')[1])
                    {
                        case "d":
                            fromDateValue = DateTime.Now.AddDays(Convert.ToInt32(string.Format(@"-{0}", fromDate.Split('-')[0])));
                            break;
                        case "m":
                            fromDateValue = DateTime.Now.AddMonths(Convert.ToInt32(string.Format(@"-{0}", fromDate.Split('-')[0])));
                            break;
                    }
                }
                catch (Exception) { fromDateValue = null; }
            }

            // wiki, blog and all (or empty) each pick a space. Any other value is looked up as a
            // content slug; when found, results are limited to its children, with space and type
            // left at the Query defaults. An unknown slug adds no restriction.
            switch (parent.ToLower())
            {
                case "wiki":
                    query.ContentType = ContentType.Article;
                    query.Space = Space.Wiki;
                    break;
                case "blog":
                    query.ContentType = ContentType.Post;
                    query.Space = Space.Blog;
                    break;
                case "":
                case "all":
                    query.ContentType = ContentType.All;
                    query.Space = Space.All;
                    break;
                default:
                    parentContent = ContentManager.Get(parent);
                    if (parentContent != null)
                    {
                        query.ParentID = parentContent.ID;
                    }
                    break;
            }

            // A filter with at least one recognised letter replaces the type chosen from parent,
            // so parent=blog with filter F searches files in the Blog space.
            if (contentType != ContentType.None)
            {
                query.ContentType = contentType;
            }
            // The date range runs from the computed start up to the moment of the call.
            if (fromDateValue.HasValue)
            {
                query.ToDate = DateTime.Now;
                query.FromDate = fromDateValue;
            }
            if (!string.IsNullOrEmpty(searchQuery))
            {
                query.Text = searchQuery;
            }

            return query;
        }


        /// <summary>
        /// Each upper-case letter adds a flag: A article, B blog, P post, C comment, F file, U
        /// profile. D, E, lower-case letters and other characters add nothing. For example, AF
        /// gives Article | File, and DE gives None, which PrepareSearch treats as no filter.
        /// </summary>
        private static ContentType GetFilter(string filter)
        {
            ContentType cType = ContentType.None;
            if (!string.IsNullOrEmpty(filter))
            {
                foreach (char f in filter.ToCharArray())
                {
                    switch (f)
                    {
                        case 'A':
                            cType = cType | ContentType.Article;
                            break;
                        case 'B':
                            cType = cType | ContentType.Blog;
                            break;
                        case 'P':
                            cType = cType | ContentType.Post;
                            break;
                        case 'D':
                            break;
                        case 'C':
                            cType = cType | ContentType.Comment;
                            break;
                        case 'E':
                            break;
                        case 'F':
                            cType = cType | ContentType.File;
                            break;
                        case 'U':
                            cType = cType | ContentType.Profile;
                            break;
                        default:
                            break;
                    }
                }
            }

            return cType;
        }

        public static void AddRssLink(Page page, string url, string title)
        {
            // The page's head must be a server control, because the link element is added to
            // page.Header.
            HtmlGenericControl meta = new HtmlGenericControl("link");
            meta.Attributes["href"] = url;
            meta.Attributes["rel"] = "alternate";
            meta.Attributes["type"] = "application/rss+xml";
            meta.Attributes["title"] = title;
            page.Header.Controls.Add(meta);
        }

        public static void SetMetaInformation(Page page, Content content, string area, string name)
        {
            HtmlMeta desc = new HtmlMeta();
            desc.Name = "Description";
            desc.Content = SettingsManager.Get("meta.description", "");
            HtmlMeta keyw = new HtmlMeta();
            keyw.Name = "Keywords";

            // The title is built as content title, then name, then area and company name, each of
            // the last two after a ' | ' separator. Content title and name are joined with no
            // separator: content Home with area Wiki and company name C gives Home | Wiki | C.
            // When every part is empty the title falls back to Incentive.
            string title = "";
            string company = SettingsManager.Get("companyname");
            if (content != null)
            {
                // The site-wide description is replaced by the stripped body, shortened with a
                // limit of 160, only when meta.usesearchtext is 1 and the body has text.
                if (SettingsManager.Get("meta.usesearchtext", "0") == "1" && content.Body.StripTags().Length > 0)
                    desc.Content = content.Body.StripTags().Ellipsis(160);
                
                    // Content.Title is added for any non-null content, whatever the description
                    // setting above.
                    title += content.Title;
                if (!string.IsNullOrEmpty(content.TagString))
                {
                    keyw.Content = content.TagString;
                }
                else
                {
                    keyw.Content = SettingsManager.Get("meta.keywords", "");
                }
            }
            else
            {
                keyw.Content = SettingsManager.Get("meta.keywords", "");
            }

            if (!string.IsNullOrEmpty(name)) { title += name; }
            if (!string.IsNullOrEmpty(area))
            {
                if (title != "") { title += " | "; }
                title += area;
            }
            if (!string.IsNullOrEmpty(company))
            {
                if (title != "") { title += " | "; }
                title += company;
            }
            if (string.IsNullOrEmpty(title))
            {
                title += "Incentive";
            }

            page.Title = title;
            // Both tags are inserted at index 1, so the keywords tag, inserted second, ends up
            // before the description.
            page.Header.Controls.AddAt(1, desc);
            page.Header.Controls.AddAt(1, keyw);
        }

        /// <summary>
        /// This will set access to comments of a post if allow comments is checked.
        /// </summary>
        /// <param name="ID">The parent's ID.</param>
        /// <param name="acl">The collection of the related ACLs.</param>
        /// <param name="mask">Unused; the children are given read access.</param>
        /// <returns><c>true</c> if all ACLs are successful.</returns>
        public static bool SetChildAcl(int ID, ContentType type, IList<AccessControlEntry> acl, AccessMask mask)
        {

            // Starts true, so content with no children of the given type returns true. Every child
            // receives the same ACL with Read access, and the loop stops at the first failure,
            // returning false and leaving later children unchanged.
            bool rc = true;
            foreach (Content item in ContentManager.GetChildren(ID, type))
            {
                rc = ContentManager.SetAccessControlList(item.ID, acl, false, AccessMask.Read);
                if (!rc)
                {
                    return rc;
                }
            }
            return rc;
        }

        /// <summary>
        /// From a string in "column;direction" format, get a sorter for articles
        /// </summary>
        public static SortItem GetArticlesSortOrder(string sortOrder) {
            string col, dir;
            SortColumn sc = SortColumn.Title;
            SortDirection sd = SortDirection.Ascending;

            // Exactly one ';' is required, as in Modified;Descending; anything else keeps the
            // default of Title ascending.
            if (sortOrder.Split(';').Length == 2)
            {
                col = sortOrder.Split(';')[0];
                dir = sortOrder.Split(';')[1];

                // Enum.IsDefined compares names case-sensitively even though Enum.Parse ignores
                // case, so a lower-case name such as modified fails the check and the default is
                // kept.
                if (Enum.IsDefined(typeof(SortColumn), col))
                {
                    sc = (SortColumn)Enum.Parse(typeof(SortColumn), col, true);
                }
                if (Enum.IsDefined(typeof(SortDirection), dir))
                {
                    sd = (SortDirection)Enum.Parse(typeof(SortDirection), dir, true);
                }
            }

            return new SortItem(sc, sd);
        }
    }
}
