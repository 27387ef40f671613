using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Transactions;
using System.Web;

using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Data;
using Sysazo.Incentive.Exceptions;
using Sysazo.Incentive.Extensions;
using Sysazo.Incentive.Helpers;
using Sysazo.Incentive.Model;
using File = Sysazo.Incentive.Model.File;

namespace Sysazo.Incentive.Logic
{
    /// <summary>
    /// Handles content: pages, blogs, posts, comments, files and profiles, their revisions, access
    /// rights, search and recycle bin.
    /// </summary>
    public static class ContentManager
    {
        /// <summary>
        /// Per-user cache key for the liked-content set, filled in with the numeric user ID.
        /// </summary>
        public const string LIKES_CACHE_KEY = "likes-{0}-content";

        #region Get

        /// <summary>
        /// Gets live (not deleted) content the current user may read; null otherwise.
        /// </summary>
        public static Content Get(int ID)
        {
            return ContentAccess.Get(ID);
        }

        /// <summary>
        /// Gets live content by its slug; null for an empty slug or when none is found.
        /// </summary>
        public static Content Get(string slug)
        {
            if (string.IsNullOrEmpty(slug))
                return null;

            return ContentAccess.GetBySlug(slug);
        }

        public static PagedList<Content> GetChildren(int ID)
        {
            return GetChildren(ID, ContentType.All);
        }

        public static PagedList<Content> GetChildren(int ID, ContentType type)
        {
            int count = 0;
            return GetChildren(ID, type, 0, 0, ref count, null);
        }

        /// <summary>
        /// Gets the direct children of the given type that the user may read, one page of them
        /// when pageSize is above 0. Pass count as 0 to have the total counted.
        /// </summary>
        public static PagedList<Content> GetChildren(int ID, ContentType type, int pageIndex, int pageSize, ref int count, IList<SortItem> sortItems)
        {
            Query query = new Query()
            {
                ParentID = ID,
                Deep = false,
                ContentType = type,
                PageIndex = pageIndex,
                PageSize = pageSize,
                Count = count,
                AddSearchTerm = false,
                // Where no order is asked for, the order stored by SetSortOrder, then the ID.
                SortItems = sortItems != null && sortItems.Count > 0 ? sortItems : new List<SortItem>()
                {
                    new SortItem(SortColumn.SortIndex, SortDirection.Ascending),
                    new SortItem(SortColumn.ID, SortDirection.Ascending)
                }
            };

            PagedList<Content> children = ContentAccess.Search(query);
            count = query.Count;
            return children;
        }

        /// <summary>
        /// The ancestors of the content, the top one first.
        /// </summary>
        public static IList<Content> GetParents(int ID)
        {
            return ContentAccess.GetParents(ID, AccessMask.Read);
        }

        /// <summary>
        /// Counts content of a type: below a parent (as the user may see it), created by a user,
        /// or, with neither, all of it.
        /// </summary>
        public static int GetCount(int? parentID, int? userID, ContentType type)
        {
            return ContentAccess.GetCount(parentID, userID, type);
        }

        public static PagedList<Content> GetForUser(int userID, ContentType contentType, ChangeItemType changeItemType, int pageIndex, int pageSize, ref int count)
        {
            return ContentAccess.GetForUser(userID, contentType, changeItemType, pageIndex, pageSize, ref count);
        }

        /// <summary>
        /// Searches content with the query. The first page of a text search is recorded among the
        /// search terms (unless the query says not to); the query gets the total count, the terms
        /// read from its text and the time the search took.
        /// </summary>
        public static PagedList<Content> Search(Query query)
        {
            if (query.SortItems == null)
                query.SortItems = new List<SortItem>();

            Stopwatch watch = Stopwatch.StartNew();
            PagedList<Content> result = ContentAccess.Search(query);
            watch.Stop();
            query.ExecutionTime = watch.Elapsed;

            if (query.AddSearchTerm && !string.IsNullOrEmpty(query.Text) && query.PageIndex == 0)
                TagAccess.AddSearchTerm(query.Text.Trim(), query.Space, query.ParentID);

            return result;
        }

        #endregion

        #region Insert, Update

        /// <summary>
        /// Inserts new content below its parent, for which the user needs Create (a comment needs
        /// Read on what it comments). The slug is made
        /// unique; without an access list the content takes its parent's. A posted file is moved
        /// into the file store. With notify, the subscribers of the content are told.
        /// </summary>
        public static bool Insert(Content content, bool notify)
        {
            AccessMask needed = content is Comment ? AccessMask.Read : AccessMask.Create;
            if (content.ParentID.HasValue && !HasAccess(content.ParentID.Value, needed))
                throw new AccessException(needed);

            User user = UserManager.CurrentUser;
            DateTime now = DateTime.UtcNow;

            if (content.Created == DateTime.MinValue) content.Created = now;
            if (content.CreatedBy == 0) content.CreatedBy = user.ID;
            if (content.CreatedName == null) content.CreatedName = user.Name;
            content.Modified = now;
            if (content.ModifiedBy == 0) content.ModifiedBy = user.ID;
            if (content.ModifiedName == null) content.ModifiedName = user.Name;
            // Content saved without allowed children (a page from EditPage, a comment) allows all.
            if (content.AllowedChildren == null) content.AllowedChildren = ContentType.All;

            content.Slug = GetSlug(!string.IsNullOrEmpty(content.Slug) ? content.Slug : GetSlugBase(content), true);
            if (string.IsNullOrEmpty(content.Slug))
                content.Slug = GetSlug(content.Type.ToString() + " " + now.Ticks, true);

            content.SearchText = GetSearchText(content);

            // Taken before the insert gives the content its ID (and a stored, empty list to read).
            IList<AccessControlEntry> acl = content.AccessControlList;
            bool success;
            using (TransactionScope ts = new TransactionScope())
            {
                success = ContentAccess.Insert(content);

                ContentAccess.SetSpace(content.ID, GetSpace(content));
                // Writing the space gave the row a new version, which a later Update compares.
                Content stored = ContentAccess.Get(content.ID, true);
                if (stored != null)
                    content.Version = stored.Version;

                if (content.Tags != null && content.Tags.Count > 0)
                    TagAccess.Insert(content.ID, content.Tags);

                if (acl == null && content.ParentID.HasValue)
                    acl = AccessControlAccess.GetAccessControlList(content.ParentID.Value);
                if (acl != null)
                    AccessControlAccess.SetAccessControlList(content.ID, acl, false, AccessMask.None);

                if (content is File)
                    FileManager.Store((File)content);

                ts.Complete();
            }

            if (notify)
                NotificationManager.Notify(content);

            return success;
        }

        public static bool Update(Content content, bool createRevision)
        {
            return Update(content, createRevision, createRevision, true, null);
        }

        public static bool Update(Content content, bool createRevision, string changeDescription)
        {
            return Update(content, createRevision, createRevision, true, changeDescription);
        }

        /// <summary>
        /// Writes changed content. With createRevision the stored state is first kept as the next
        /// revision and the content is stamped as modified by the current user with the change
        /// description; without it, Modified stays as it was (a minor or automatic change).
        /// Returns false when the content was changed by someone else since it was read.
        /// </summary>
        public static bool Update(Content content, bool createRevision, bool notify, bool checkAccess, string changeDescription)
        {
            // A comment may also be edited by its author.
            if (checkAccess && !HasAccess(content.ID, AccessMask.Write)
                && !(content is Comment && content.CreatedBy == UserManager.CurrentUser.ID))
                throw new AccessException(AccessMask.Write);

            bool success;
            using (TransactionScope ts = new TransactionScope())
            {
                if (createRevision)
                {
                    Content stored = ContentAccess.Get(content.ID, true);
                    if (stored != null)
                    {
                        Revision revision = new Revision()
                        {
                            ContentID = stored.ID,
                            Title = stored.Title,
                            Summary = stored.Summary,
                            Body = stored.Body,
                            Created = stored.Modified,
                            CreatedBy = stored.ModifiedBy,
                            CreatedName = stored.ModifiedName,
                            ChangeDescription = stored.ChangeDescription,
                            Version = RevisionAccess.GetNextVersionNumber(stored.ID)
                        };
                        if (stored is File)
                        {
                            revision.MimeType = ((File)stored).MimeType;
                            revision.Size = ((File)stored).Size;
                        }
                        RevisionAccess.Insert(revision);

                        if (stored is File)
                            FileManager.KeepVersion((File)stored, revision);
                    }

                    User user = UserManager.CurrentUser;
                    content.Modified = DateTime.UtcNow;
                    content.ModifiedBy = user.ID;
                    content.ModifiedName = user.Name;
                    content.ChangeDescription = changeDescription;
                }
                else if (changeDescription != null)
                {
                    content.ChangeDescription = changeDescription;
                }

                content.SearchText = GetSearchText(content);
                success = ContentAccess.Update(content);

                if (success)
                {
                    TagAccess.Remove(content.ID, null);
                    if (content.Tags != null && content.Tags.Count > 0)
                        TagAccess.Insert(content.ID, content.Tags);

                    if (content is File)
                        FileManager.Store((File)content);

                    ts.Complete();
                }
            }

            if (success && notify)
                NotificationManager.Notify(content);

            return success;
        }

        public static bool SetAttributes(Content content)
        {
            return ContentAccess.SetAttributes(content);
        }

        public static bool SetVisibility(Content content)
        {
            return ContentAccess.SetVisibility(content);
        }

        /// <summary>
        /// Sets the types and templates allowed below the content, with recursive on all its
        /// pages below as well (those the user administers).
        /// </summary>
        public static bool SetAllowedChildren(int ID, bool recursive, ContentType children, string templates)
        {
            return ContentAccess.SetAllowedChildren(ID, recursive, children, templates);
        }

        /// <summary>
        /// Stores the list order as the sort order of the content.
        /// </summary>
        public static bool SetSortOrder(IList<Content> content)
        {
            return ContentAccess.SetSortOrder(content);
        }

        public static bool IncrementViews(int ID)
        {
            return ContentAccess.IncrementViews(ID);
        }

        public static bool RebuildTags(int ID)
        {
            return ContentAccess.RebuildTags(ID);
        }

        #endregion

        #region Delete, Restore, Remove, Copy, Move

        /// <summary>
        /// Moves the content (and with recursive the content below it that the user may delete) to
        /// the recycle bin. The user needs Delete on the content.
        /// </summary>
        public static bool Delete(int ID, bool recursive)
        {
            if (!HasAccess(ID, AccessMask.Delete))
                throw new AccessException(AccessMask.Delete);

            bool success;
            using (TransactionScope ts = new TransactionScope())
            {
                success = ContentAccess.Delete(ID);

                if (recursive)
                {
                    foreach (Content child in ContentAccess.GetDescendants(ID, 0, AccessMask.Delete, ContentType.All, false))
                    {
                        if (child.ID != ID)
                            ContentAccess.Delete(child.ID);
                    }
                }

                ts.Complete();
            }

            return success;
        }

        /// <summary>
        /// Takes content back out of the recycle bin.
        /// </summary>
        public static bool Restore(int ID)
        {
            if (!HasAccess(ID, AccessMask.Delete))
                throw new AccessException(AccessMask.Delete);

            return ContentAccess.Restore(ID);
        }

        public static bool Remove(int ID, bool recursive)
        {
            return Remove(ID, recursive, true);
        }

        /// <summary>
        /// Removes content for good (deleted or not), with recursive everything below it as well,
        /// the deepest first, together with its stored files. With checkAccess the user needs
        /// Delete on it or must have created it.
        /// </summary>
        public static bool Remove(int ID, bool recursive, bool checkAccess)
        {
            Content content = ContentAccess.Get(ID, true);
            if (content == null)
                return false;

            if (checkAccess && !HasAccess(ID, AccessMask.Delete) && content.CreatedBy != UserManager.CurrentUser.ID)
                throw new AccessException(AccessMask.Delete);

            List<Content> items = new List<Content>();
            if (recursive)
                items.AddRange(ContentAccess.GetDescendants(ID, 0, AccessMask.None, ContentType.All, true).Where(c => c.ID != ID).Reverse());
            items.Add(content);

            bool success = false;
            using (TransactionScope ts = new TransactionScope())
            {
                foreach (Content item in items)
                {
                    success = ContentAccess.Remove(item.ID);
                }

                ts.Complete();
            }

            foreach (Content item in items)
            {
                if (item is File)
                    FileManager.Remove((File)item);
            }

            return success;
        }

        /// <summary>
        /// Copies the content (with recursive the content below it as well) below the target and
        /// returns the copy. With resetAccess the copies take the target's access list, else
        /// each keeps the list of its original.
        /// </summary>
        public static Content Copy(int sourceID, int targetID, bool recursive, bool resetAccess)
        {
            if (!HasAccess(targetID, AccessMask.Create))
                throw new AccessException(AccessMask.Create);

            Content source = ContentAccess.Get(sourceID);
            if (source == null)
                return null;

            IList<Content> items = recursive
                ? ContentAccess.GetDescendants(sourceID, 0, AccessMask.Read, ContentType.All, false)
                : new List<Content>() { source };

            IList<AccessControlEntry> targetAcl = AccessControlAccess.GetAccessControlList(targetID);
            Dictionary<int, int> copies = new Dictionary<int, int>();
            Content copy = null;

            using (TransactionScope ts = new TransactionScope())
            {
                // GetDescendants walks depth first, so a parent is always copied before its
                // children.
                foreach (Content item in items)
                {
                    int originalID = item.ID;
                    int parentID;
                    if (originalID == sourceID)
                        parentID = targetID;
                    else if (!item.ParentID.HasValue || !copies.TryGetValue(item.ParentID.Value, out parentID))
                        continue;

                    item.AccessControlList = resetAccess ? targetAcl : AccessControlAccess.GetAccessControlList(originalID);
                    if (item is File)
                        ((File)item).UploadedPath = ((File)item).FullPath;

                    item.ID = 0;
                    item.ParentID = parentID;
                    item.Slug = null;
                    item.CreatedBy = 0;
                    item.CreatedName = null;
                    item.ModifiedBy = 0;
                    item.ModifiedName = null;
                    item.Created = DateTime.MinValue;
                    item.Views = 0;
                    item.Deleted = false;

                    Insert(item, false);
                    copies[originalID] = item.ID;

                    if (originalID == sourceID)
                        copy = item;
                }

                ts.Complete();
            }

            return copy;
        }

        /// <summary>
        /// Moves the content below the target. The target must not be the content itself nor lie
        /// below it, and the user needs Create on the target.
        /// </summary>
        public static bool Move(int ID, int targetID)
        {
            if (!ContentAccess.IsValidTarget(ID, targetID))
                throw new IncentiveException("The content cannot be moved below itself.");

            if (!HasAccess(targetID, AccessMask.Create))
                throw new AccessException(AccessMask.Create);

            Content content = ContentAccess.Get(ID);
            if (content == null)
                return false;

            bool success;
            using (TransactionScope ts = new TransactionScope())
            {
                content.ParentID = targetID;
                content.SearchText = GetSearchText(content);
                success = ContentAccess.Update(content);

                if (success)
                {
                    Space space = GetSpace(content);
                    foreach (Content item in ContentAccess.GetDescendants(ID, 0, AccessMask.None, ContentType.All, true))
                        ContentAccess.SetSpace(item.ID, space);

                    ts.Complete();
                }
            }

            return success;
        }

        #endregion

        #region Revisions

        public static Revision GetRevision(int contentID, int version)
        {
            return RevisionAccess.Get(contentID, version);
        }

        /// <summary>
        /// One page of the kept revisions, the newest first; all of them with pageSize 0.
        /// </summary>
        public static PagedList<Revision> GetRevisions(int contentID, int pageIndex, int pageSize, out int count)
        {
            count = 0;
            return RevisionAccess.GetRevisions(contentID, pageIndex, pageSize, ref count);
        }

        /// <summary>
        /// Sets the content back to the given revision; its present state is kept as a new
        /// revision.
        /// </summary>
        public static bool Revert(int contentID, int version, string changeDescription)
        {
            Content content = Get(contentID);
            Revision revision = GetRevision(contentID, version);
            if (content == null || revision == null)
                return false;

            content.Title = revision.Title;
            content.Summary = revision.Summary;
            content.Body = revision.Body;
            if (content is File)
            {
                File file = (File)content;
                file.MimeType = revision.MimeType;
                file.Size = revision.Size;
                file.UploadedPath = file.GetVersionPath(revision);
            }

            return Update(content, true, true, true, changeDescription);
        }

        /// <summary>
        /// Removes one kept revision (and its stored file); the user needs Delete on the content.
        /// </summary>
        public static bool RemoveRevision(int contentID, int version)
        {
            if (!HasAccess(contentID, AccessMask.Delete))
                throw new AccessException(AccessMask.Delete);

            Revision revision = GetRevision(contentID, version);
            if (revision == null)
                return false;

            bool success = RevisionAccess.Remove(revision.ID);

            File file = Get(contentID) as File;
            if (success && file != null)
                FileManager.Remove(file.GetVersionPath(revision));

            return success;
        }

        #endregion

        #region Access control

        /// <summary>
        /// The current user's rights on the content; administrators have all.
        /// </summary>
        public static AccessMask GetAccessMask(int contentID)
        {
            if (UserManager.CurrentUser.IsAdmin)
                return AccessMask.All;

            return AccessControlAccess.GetAccessMask(contentID);
        }

        /// <summary>
        /// Whether the current user holds every right of mask on the content.
        /// </summary>
        public static bool HasAccess(int contentID, AccessMask mask)
        {
            return HasAccess(mask, GetAccessMask(contentID));
        }

        /// <summary>
        /// Whether the rights given hold every right required.
        /// </summary>
        public static bool HasAccess(AccessMask required, AccessMask mask)
        {
            return (mask & required) == required;
        }

        public static IList<AccessControlEntry> GetAccessControlList(int contentID)
        {
            return AccessControlAccess.GetAccessControlList(contentID);
        }

        /// <summary>
        /// Replaces the access list of the content (with recursive of all content below it too).
        /// A mask other than None limits the change to content on which the user holds it.
        /// </summary>
        public static bool SetAccessControlList(int contentID, IList<AccessControlEntry> acl, bool recursive, AccessMask mask)
        {
            return AccessControlAccess.SetAccessControlList(contentID, acl, recursive, mask);
        }

        #endregion

        #region Likes

        static HashSet<int> GetLikes(int userID)
        {
            string cacheKey = string.Format(LIKES_CACHE_KEY, userID);
            HashSet<int> likes = (HashSet<int>)HttpRuntime.Cache[cacheKey];
            if (likes == null)
            {
                likes = ContentAccess.GetLikes(userID);
                if (likes != null)
                    HttpRuntime.Cache[cacheKey] = likes;
            }

            return likes;
        }

        public static bool IsLiked(int contentID)
        {
            return GetLikes(UserManager.CurrentUser.ID).Contains(contentID);
        }

        public static void Like(int contentID)
        {
            ContentAccess.SetLike(contentID, UserManager.CurrentUser.ID, true);
            HttpRuntime.Cache.Remove(string.Format(LIKES_CACHE_KEY, UserManager.CurrentUser.ID));
        }

        public static void Unlike(int contentID)
        {
            ContentAccess.SetLike(contentID, UserManager.CurrentUser.ID, false);
            HttpRuntime.Cache.Remove(string.Format(LIKES_CACHE_KEY, UserManager.CurrentUser.ID));
        }

        #endregion

        #region Slugs, search text, search terms

        /// <summary>
        /// Makes a slug of a name: lower case letters and digits, with a single "-" for each run of
        /// anything else, for example "Start Page!" gives "start-page". With unique, a "-2", "-3"
        /// and so on is added until no content has the slug. An empty name gives "".
        /// </summary>
        public static string GetSlug(string name, bool unique)
        {
            StringBuilder sb = new StringBuilder();
            if (name != null)
            {
                foreach (char c in name.Trim().ToLowerInvariant())
                {
                    if (char.IsLetterOrDigit(c))
                        sb.Append(c);
                    else if (sb.Length > 0 && sb[sb.Length - 1] != '-')
                        sb.Append('-');
                }
            }
            string slug = sb.ToString().Trim('-');

            if (unique && slug.Length > 0 && !ContentAccess.IsUnique(slug))
            {
                int i = 2;
                while (!ContentAccess.IsUnique(slug + "-" + i))
                    i++;
                slug = slug + "-" + i;
            }

            return slug;
        }

        /// <summary>
        /// The plain text that the full-text search reads: title, summary, body, tags and
        /// attribute values, without markup.
        /// </summary>
        public static string GetSearchText(Content content)
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(content.Title);
            sb.AppendLine(content.Summary.StripTags());
            sb.AppendLine(content.Body.StripTags());
            sb.AppendLine(content.TagString);
            sb.AppendLine(content.Attributes.ToString());

            return HttpUtility.HtmlDecode(sb.ToString()).Trim();
        }

        /// <summary>
        /// Writes the search text of all content anew.
        /// </summary>
        public static void RebuildSearchText()
        {
            ContentAccess.ResetSearchText();
        }

        /// <summary>
        /// Forgets the recorded search terms.
        /// </summary>
        public static void ClearSearchWords()
        {
            ContentAccess.ResetSearchTable();
        }

        /// <summary>
        /// The most searched terms that start with the given text.
        /// </summary>
        public static IList<Tag> GetSearchCloud(Space space, string term, int count)
        {
            return TagAccess.GetSearchTerms(space, term, count);
        }

        /// <summary>
        /// The most searched terms of the last days, weighted for a cloud.
        /// </summary>
        public static IList<Tag> GetSearchCloud(Space space, int? contentID, int days, int count)
        {
            IList<Tag> tags = TagAccess.GetSearchTerms(space, contentID, days, count);
            TagManager.SetRelativeWeight(tags);
            return tags;
        }

        #endregion

        #region Index Server

        /// <summary>
        /// Searches the file store through the Indexing Service catalog named by the setting
        /// general.indexservercatalog and returns the stored files found that the user may read
        /// (one page of them when the query pages). Without a catalog or text nothing is found.
        /// </summary>
        public static PagedList<Content> IndexSearch(Query query)
        {
            List<Content> files = new List<Content>();
            string catalog = SettingsManager.Get("general.indexservercatalog");

            if (!string.IsNullOrEmpty(catalog) && !string.IsNullOrEmpty(query.Text))
            {
                foreach (DataRow row in QueryIndex(catalog, query.Text).Rows)
                {
                    // Stored files are named by their content ID; revisions and thumbnails are not.
                    int id;
                    if (int.TryParse(Path.GetFileName(row["Path"].ToString()), out id))
                    {
                        Content file = Get(id);
                        if (file != null)
                            files.Add(file);
                    }
                }
            }

            query.Count = files.Count;
            IList<Content> page = query.Paging ? files.Skip(query.PageIndex * query.PageSize).Take(query.PageSize).ToList() : files;
            return new PagedList<Content>(page, query.PageIndex, query.PageSize, query.Count);
        }

        /// <summary>
        /// Searches the catalog named by general.externalindexservercatalog and returns one page
        /// of its rows (Path, FileIndex, Size, Write, Rank); count gets the number of all rows.
        /// </summary>
        public static List<DataRow> ExternalIndexSearch(Query query, ref int count)
        {
            List<DataRow> rows = new List<DataRow>();
            string catalog = SettingsManager.Get("general.externalindexservercatalog");

            if (!string.IsNullOrEmpty(catalog) && !string.IsNullOrEmpty(query.Text))
                rows.AddRange(QueryIndex(catalog, query.Text).Rows.Cast<DataRow>());

            count = rows.Count;
            return query.Paging ? rows.Skip(query.PageIndex * query.PageSize).Take(query.PageSize).ToList() : rows;
        }

        /// <summary>
        /// The number of files that the internal (or, with external, the external) catalog finds
        /// for the text.
        /// </summary>
        public static int IndexSearchCount(string text, bool external)
        {
            string catalog = SettingsManager.Get(external ? "general.externalindexservercatalog" : "general.indexservercatalog");
            if (string.IsNullOrEmpty(catalog) || string.IsNullOrEmpty(text))
                return 0;

            int id;
            return QueryIndex(catalog, text).Rows.Cast<DataRow>()
                .Count(row => external || int.TryParse(Path.GetFileName(row["Path"].ToString()), out id));
        }

        /// <summary>
        /// The file at path, when the catalog holds it (with that file index, unless 0) and it
        /// still exists; null otherwise, so no other file can be fetched.
        /// </summary>
        public static FileResult GetIndexFile(long fileIndex, string path, string catalog)
        {
            if (string.IsNullOrEmpty(catalog) || string.IsNullOrEmpty(path))
                return null;

            string sql = string.Format("SELECT Path, FileIndex FROM SCOPE() WHERE FileName = '{0}'", IndexLiteral(Path.GetFileName(path)));
            foreach (DataRow row in ExecuteIndexQuery(catalog, sql).Rows)
            {
                if (string.Equals(row["Path"].ToString(), path, StringComparison.OrdinalIgnoreCase)
                    && (fileIndex == 0 || Convert.ToInt64(row["FileIndex"]) == fileIndex)
                    && System.IO.File.Exists(path))
                {
                    return new FileResult(new FileInfo(path));
                }
            }

            return null;
        }

        /// <summary>
        /// The catalog's files whose contents match the text, best first.
        /// </summary>
        static DataTable QueryIndex(string catalog, string text)
        {
            string sql = string.Format("SELECT Path, FileIndex, Size, Write, Rank FROM SCOPE() WHERE FREETEXT(Contents, '{0}') ORDER BY Rank DESC", IndexLiteral(text));
            return ExecuteIndexQuery(catalog, sql);
        }

        /// <summary>
        /// Runs a query of the Indexing Service (OLE DB provider MSIDXS) on a catalog; the
        /// provider takes no parameters, so values go in as literals made by IndexLiteral.
        /// </summary>
        static DataTable ExecuteIndexQuery(string catalog, string sql)
        {
            DataTable table = new DataTable();
            using (OleDbConnection connection = new OleDbConnection("Provider=MSIDXS;Data Source=" + catalog))
            using (OleDbDataAdapter adapter = new OleDbDataAdapter(sql, connection))
            {
                adapter.Fill(table);
            }
            return table;
        }

        /// <summary>
        /// A value for a quoted literal of the index query language: quotes are dropped.
        /// </summary>
        static string IndexLiteral(string value)
        {
            return value.Replace("'", " ").Replace("\"", " ");
        }

        #endregion

        /// <summary>
        /// The name a new slug is made from: the title, for a file without its extension.
        /// </summary>
        static string GetSlugBase(Content content)
        {
            string name = content.Title;
            if (content is File && name != null && name.LastIndexOf('.') > 0)
                name = name.Substring(0, name.LastIndexOf('.'));
            return name;
        }

        /// <summary>
        /// Blogs, posts and all content below a blog or post belong to the blog space, the rest
        /// to the wiki.
        /// </summary>
        static Space GetSpace(Content content)
        {
            if (content.Type == ContentType.Blog || content.Type == ContentType.Post)
                return Space.Blog;

            if (content.ParentID.HasValue)
            {
                Content parent = ContentAccess.Get(content.ParentID.Value, true);
                if (parent != null && (parent.Type == ContentType.Blog || parent.Type == ContentType.Post))
                    return Space.Blog;

                foreach (Content ancestor in ContentAccess.GetParents(content.ParentID.Value, AccessMask.None))
                {
                    if (ancestor.Type == ContentType.Blog || ancestor.Type == ContentType.Post)
                        return Space.Blog;
                }
            }

            return Space.Wiki;
        }
    }
}
