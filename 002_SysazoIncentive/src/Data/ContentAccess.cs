/*
 * Reads and writes rows of dbo.Content and the related Rating, Like, Tag, UserAccess and
 * ChildCount tables through Enterprise Library Database commands built from SQL text. Each method
 * creates its own Database from DatabaseHelper, binds parameters and executes; read methods pass
 * the open reader to one of the two Fill overloads, which map a fixed 36-column select list onto
 * Content subclasses chosen by the Type column. For users who are not administrators, queries
 * splice the shared access-control join and visibility condition constants into string.Format
 * placeholders; administrators get a constant full access mask instead. Insert and Update read the
 * row Version back afterwards, and Update needs that Version for its concurrency check.
 */
#region Using Directives
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.Common;
using System.Transactions;
using System.Text;

using Microsoft.Practices.EnterpriseLibrary.Data;

using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Model;
using Sysazo.Incentive.Extensions;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Helpers;
#endregion

namespace Sysazo.Incentive.Data
{
  /// <summary>
  /// Static-only data access class: it holds no instance state, and every method opens its own
  /// Database, so calls share nothing in memory; the current user's identity and admin flag come
  /// from UserManager.CurrentUser on each call.
  /// </summary>
  internal class ContentAccess
  {
    internal const string JOIN_ACCESS_CONTROL = "JOIN UserAccess ON UserAccess.ContentID = Content.ID AND UserAccess.UserID = @UserID";
    /// <summary>
    /// Left join, so content with no ChildCount row of ChildType 8 still appears; the select lists
    /// wrap Comments.Count in ISNULL so such rows report 0.
    /// </summary>
    internal const string JOIN_COMMENTS = "LEFT JOIN ChildCount AS Comments ON Comments.ContentID = Content.ID AND Comments.ChildType = 8";
    internal const string ACCESS_CONTROL_CONDITION = "UserAccess.AccessMask & @AccessMask = @AccessMask";
    /// <summary>
    /// The last modifier always sees the row; anyone else sees it only when Visible is set and the
    /// current UTC time falls inside the window, where a NULL bound leaves that side open.
    /// </summary>
    internal const string VISIBILITY_CONDITION = "(ModifiedBy = @UserID OR (Visible = 1 AND (VisibleFrom IS NULL OR VisibleFrom <= GETUTCDATE()) AND (VisibleTo IS NULL OR VisibleTo >= GETUTCDATE())))";
    /// <summary>
    /// Starts with " AND" so it can be appended straight after the ON condition of
    /// JOIN_ACCESS_CONTROL, making the mask test part of the join.
    /// </summary>
    internal const string AND_ACCESS_CONTROL = " AND UserAccess.AccessMask & @AccessMask = @AccessMask";
    /// <summary>
    /// Same text as VISIBILITY_CONDITION with a leading " AND"; callers that need it as a
    /// standalone WHERE condition take Substring(4), which strips the four characters " AND".
    /// </summary>
    internal const string AND_VISIBILITY_CHECK = " AND (ModifiedBy = @UserID OR (Visible = 1 AND (VisibleFrom IS NULL OR VisibleFrom <= GETUTCDATE()) AND (VisibleTo IS NULL OR VisibleTo >= GETUTCDATE())))";

    /*
     * DML
     */
    internal static bool IncrementViews(int ID)
    {
      // The increment happens inside one UPDATE statement, so the count is never read into memory
      // and written back.
      Database database = DatabaseHelper.CreateDatabase();
      DbCommand dbCommand = database.GetSqlStringCommand(@"UPDATE dbo.Content 
SET Views = Views + 1
WHERE ID = @ContentID");

      database.AddInParameter(dbCommand, "ContentID", DbType.Int32, ID);

      // ExecuteNonQuery returns the affected row count, so an ID that matches no row gives false
      // rather than an exception.
      return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
    }

    internal static bool Insert(Content content)
    {
      Database database = DatabaseHelper.CreateDatabase();
      // One batch inserts the row and returns SCOPE_IDENTITY converted to int, so ExecuteScalar
      // yields an int that the cast below can unbox directly.
      DbCommand dbCommand = database.GetSqlStringCommand(@"INSERT INTO dbo.Content (
  ParentID, Type, Slug, Title, Summary, Body, Tags, MimeType, Size, Views, SortIndex,
  AllowedChildren, Template, AllowedTemplates, Created, CreatedBy, CreatedName, Modified, ModifiedBy, ModifiedName, 
  ExternalName, ExternalEmail, ExternalUrl, Visible, VisibleFrom, VisibleTo, Deleted, ChangeDescription, Attributes, Shared, SearchText
) VALUES (
  @ParentID, @Type, @Slug, @Title, @Summary, @Body, @Tags, @MimeType, @Size, @Views, @SortIndex,
  @AllowedChildren, @Template, @AllowedTemplates, @Created, @CreatedBy, @CreatedName, @Modified, @ModifiedBy, @ModifiedName, 
  @ExternalName, @ExternalEmail, @ExternalUrl, @Visible, @VisibleFrom, @VisibleTo, @Deleted, @ChangeDescription, @Attributes, @Shared, @SearchText
);

SELECT CONVERT(int, SCOPE_IDENTITY())");

      // Parameters are bound by name, so their order here need not match the column list.
      database.AddInParameter(dbCommand, "ParentID", DbType.Int32, content.ParentID);
      // The ContentType enum is stored in a tinyint-sized column via DbType.Byte.
      database.AddInParameter(dbCommand, "Type", DbType.Byte, content.Type);
      database.AddInParameter(dbCommand, "Slug", DbType.String, content.Slug);
      database.AddInParameter(dbCommand, "Title", DbType.String, content.Title);
      database.AddInParameter(dbCommand, "Summary", DbType.Xml, content.Summary);
      database.AddInParameter(dbCommand, "Body", DbType.Xml, content.Body);
      // TagString is the flattened tag list; the Fill methods later split this column on ", ".
      database.AddInParameter(dbCommand, "Tags", DbType.String, content.TagString);
      // MimeType and Size are only taken from File instances; every other type writes NULL. The
      // cast relies on Type being File only for File objects.
      database.AddInParameter(dbCommand, "MimeType", DbType.String, content.Type == ContentType.File ? ((File)content).MimeType : null);
      database.AddInParameter(dbCommand, "Size", DbType.Int32, content.Type == ContentType.File ? ((File)content).Size : (int?)null);
      database.AddInParameter(dbCommand, "Views", DbType.Int32, content.Views);
      database.AddInParameter(dbCommand, "SortIndex", DbType.Int16, content.SortIndex);
      database.AddInParameter(dbCommand, "AllowedChildren", DbType.Byte, content.AllowedChildren);
      database.AddInParameter(dbCommand, "Template", DbType.String, content.Template);
      database.AddInParameter(dbCommand, "AllowedTemplates", DbType.String, content.AllowedTemplatesString);
      database.AddInParameter(dbCommand, "Created", DbType.DateTime, content.Created);
      database.AddInParameter(dbCommand, "CreatedBy", DbType.Int32, content.CreatedBy);
      database.AddInParameter(dbCommand, "CreatedName", DbType.String, content.CreatedName);
      database.AddInParameter(dbCommand, "Modified", DbType.DateTime, content.Modified);
      database.AddInParameter(dbCommand, "ModifiedBy", DbType.Int32, content.ModifiedBy);
      database.AddInParameter(dbCommand, "ModifiedName", DbType.String, content.ModifiedName);
      // The three external author fields are only read from Comment instances; other types store
      // NULL.
      database.AddInParameter(dbCommand, "ExternalName", DbType.String, content.Type == ContentType.Comment ? ((Comment)content).ExternalName : null);
      database.AddInParameter(dbCommand, "ExternalEmail", DbType.String, content.Type == ContentType.Comment ? ((Comment)content).ExternalEmail : null);
      database.AddInParameter(dbCommand, "ExternalUrl", DbType.String, content.Type == ContentType.Comment ? ((Comment)content).ExternalUrl : null);
      database.AddInParameter(dbCommand, "Visible", DbType.Boolean, content.Visible);
      database.AddInParameter(dbCommand, "VisibleFrom", DbType.DateTime, content.VisibleFrom);
      database.AddInParameter(dbCommand, "VisibleTo", DbType.DateTime, content.VisibleTo);
      database.AddInParameter(dbCommand, "Deleted", DbType.Boolean, content.Deleted);
      database.AddInParameter(dbCommand, "ChangeDescription", DbType.String, content.ChangeDescription);
      // Attributes are serialized to XML; Fill reverses this with AttributeDictionary.FromXml.
      database.AddInParameter(dbCommand, "Attributes", DbType.Xml, content.Attributes.ToXml());
      // Shared is only meaningful for FeedPackage; for other types the nullable cast makes the
      // parameter NULL.
      database.AddInParameter(dbCommand, "Shared", DbType.Boolean, content.Type == ContentType.FeedPackage ? ((FeedPackage)content).IsShared : (bool?)null);
      database.AddInParameter(dbCommand, "SearchText", DbType.String, content.SearchText);

      // The new identity is written back into the caller's object, so the same instance can be
      // used for later Update calls.
      content.ID = (int)database.ExecuteScalar(dbCommand);

      // Version is not part of the insert; its value comes from the database and is read back in a
      // second round trip so a following Update has the value it compares against.
      dbCommand = database.GetSqlStringCommand(@"SELECT Version
FROM dbo.Content 
WHERE ID = @ID");
      database.AddInParameter(dbCommand, "ID", DbType.Int32, content.ID);
      content.Version = (byte[])database.ExecuteScalar(dbCommand);

      // Always returns true; a failed insert surfaces as an exception from ExecuteScalar instead
      // of a false result.
      return true;
    }

    /// <summary>
    /// Records or replaces one user's rating, then recomputes and returns the content's average
    /// rating.
    /// </summary>
    internal static double SetRating(int contentID, int userID, short value)
    {
      Database database = DatabaseHelper.CreateDatabase();
      // Keeps one Rating row per content and user: insert if absent, otherwise overwrite. The
      // average over all ratings for the content is computed as DECIMAL(3,2), copied into
      // Content.Rating and selected last; for ratings 4 and 5 it returns 4.50.
      DbCommand dbCommand = database.GetSqlStringCommand(@"DECLARE @RateAvg DECIMAL(3,2)

IF NOT EXISTS(SELECT [Value] FROM Rating WHERE ContentID = @ContentID AND UserID = @UserID)
    INSERT INTO Rating (ContentID, UserID, [Value]) VALUES (@ContentID, @UserID, @Value)
ELSE
    UPDATE Rating SET [Value] = @Value WHERE ContentID = @ContentID AND UserID = @UserID

SELECT @RateAvg = AVG(CONVERT(DECIMAL(3,2),[Value])) 
FROM Rating
WHERE ContentID = @ContentID

UPDATE Content 
SET	Rating = @RateAvg
WHERE ID = @ContentID

SELECT @RateAvg");

      database.AddInParameter(dbCommand, "ContentID", System.Data.DbType.Int32, contentID);
      database.AddInParameter(dbCommand, "UserID", System.Data.DbType.Int32, userID);
      database.AddInParameter(dbCommand, "Value", System.Data.DbType.Int16, value);

      // ExecuteScalar returns the first column of the final SELECT, which is the new average.
      return Convert.ToDouble(database.ExecuteScalar(dbCommand));
    }

    /// <summary>
    /// Returns the set of content IDs the user has liked; the HashSet gives constant-time
    /// membership checks for callers.
    /// </summary>
    internal static HashSet<int> GetLikes(int userID)
    {
      HashSet<int> list = new HashSet<int>(); ;

      Database database = DatabaseHelper.CreateDatabase();
      // Rows with a NULL ContentID are skipped, so only likes that point at content are returned.
      DbCommand dbCommand = database.GetSqlStringCommand(@"
SELECT ContentID 
FROM dbo.[Like] 
WHERE UserID = @UserID 
AND ContentID IS NOT NULL");

      database.AddInParameter(dbCommand, "UserID", DbType.Int32, userID);

      using (IDataReader dr = database.ExecuteReader(dbCommand))
      {
        while (dr.Read())
        {
          list.Add(dr.GetInt32(0));
        }
      }

      return list;
    }

    /// <summary>
    /// Adds or removes one user's like and then refreshes the cached like count on the content row.
    /// </summary>
    internal static void SetLike(int contentID, int userID, bool like)
    {
      Database database = DatabaseHelper.CreateDatabase();
      DbCommand dbCommand;

      if (like)
      {
        // The NOT EXISTS guard makes a repeated like a no-op instead of inserting a duplicate row.
        dbCommand = database.GetSqlStringCommand(@"
IF NOT EXISTS(SELECT * FROM dbo.[Like] WHERE UserID = @UserID AND ContentID = @ContentID)
  INSERT INTO dbo.[Like] (UserID, ContentID) VALUES (@UserID, @ContentID);
");
      }
      else
      {
        // Removing a like that does not exist deletes nothing and is not an error.
        dbCommand = database.GetSqlStringCommand(@"
DELETE FROM dbo.[Like] 
WHERE UserID = @UserID 
AND ContentID = @ContentID;
");
      }

      // Appended to whichever branch was chosen, so after either action Content.Likes is recounted
      // from the Like table rather than adjusted by one.
      dbCommand.CommandText += @"
DECLARE @Likes int;

SELECT @Likes = COUNT(*) 
FROM dbo.[Like]
WHERE ContentID = @ContentID;

UPDATE Content
SET	Likes = @Likes
WHERE ID = @ContentID";

      // Both branches and the recount use the same two parameters.
      database.AddInParameter(dbCommand, "UserID", DbType.Int32, userID);
      database.AddInParameter(dbCommand, "ContentID", DbType.Int32, contentID);

      database.ExecuteNonQuery(dbCommand);
    }

    /// <summary>
    /// Checks whether a slug is free across all content rows, including soft-deleted ones, since
    /// the query has no Deleted filter.
    /// </summary>
    internal static bool IsUnique(string slug)
    {
      Database database = DatabaseHelper.CreateDatabase();
      DbCommand dbCommand = database.GetSqlStringCommand(@"SELECT 1
FROM Content
WHERE Slug = @Slug");

      database.AddInParameter(dbCommand, "Slug", DbType.String, slug);

      // With no matching row ExecuteScalar returns null, which Convert.ToBoolean turns into false,
      // so the method returns true; any match returns 1 and the method returns false.
      return !Convert.ToBoolean(database.ExecuteScalar(dbCommand));
    }

    /// <summary>
    /// Decides whether the target may become the new location of the source, refusing the source
    /// itself and any of its non-deleted descendants.
    /// </summary>
    internal static bool IsValidTarget(int sourceID, int targetID)
    {
      // Moving a node onto itself is refused without a database call.
      if (sourceID.Equals(targetID)) { return false; }

      Database database = DatabaseHelper.CreateDatabase();
      // The recursive CTE starts at the source and repeatedly adds rows whose ParentId is already
      // in the set, collecting the whole subtree. Deleted rows are still walked through but cannot
      // be matched as the target.
      DbCommand dbCommand = database.GetSqlStringCommand(@"WITH Hierarchy AS (
  SELECT c.ID, c.ParentID, c.Deleted, 1 as Depth
  FROM dbo.Content c
  WHERE ID = @SourceID
  UNION ALL
  SELECT c.ID, c.ParentID, c.Deleted, h.Depth + 1 as Depth
  FROM Content c JOIN Hierarchy h ON c.ParentId = h.Id
) 
SELECT ID
FROM Hierarchy
WHERE Deleted = 0
AND ID = @TargetID");

      database.AddInParameter(dbCommand, "SourceID", DbType.String, sourceID);
      database.AddInParameter(dbCommand, "TargetID", DbType.String, targetID);

      // A target found in the subtree makes the result false; no match gives null, so the result
      // is true.
      return !Convert.ToBoolean(database.ExecuteScalar(dbCommand));
    }

    /// <summary>
    /// Writes every column of the object back to its row, guarded by the row Version.
    /// </summary>
    internal static bool Update(Content content)
    {
      Database database = DatabaseHelper.CreateDatabase();
      // The Version condition makes this optimistic concurrency: if the row was changed since the
      // object was loaded its Version differs, no row is updated, and the method returns false.
      // Views and Created are overwritten from the object as well.
      DbCommand dbCommand = database.GetSqlStringCommand(@"UPDATE dbo.Content SET 
  ParentID = @ParentID, Type = @Type, Slug = @Slug, Title = @Title, Summary = @Summary,
  Body = @Body, Tags = @Tags, MimeType = @MimeType, Size = @Size, Views = @Views,
  SortIndex = @SortIndex, AllowedChildren = @AllowedChildren, Template = @Template, AllowedTemplates = @AllowedTemplates, Created = @Created, 
  CreatedBy = @CreatedBy, CreatedName = @CreatedName, Modified = @Modified, ModifiedBy = @ModifiedBy, 
  ModifiedName = @ModifiedName, ExternalName = @ExternalName, ExternalEmail = @ExternalEmail, 
  ExternalUrl = @ExternalUrl, Visible = @Visible, VisibleFrom = @VisibleFrom, VisibleTo = @VisibleTo, 
  Deleted = @Deleted, ChangeDescription = @ChangeDescription, Attributes = @Attributes, Shared = @Shared, SearchText = @SearchText
WHERE ID = @ID
AND Version = @Version");

      database.AddInParameter(dbCommand, "ParentID", DbType.Int32, content.ParentID);
      database.AddInParameter(dbCommand, "Type", DbType.Byte, content.Type);
      database.AddInParameter(dbCommand, "Slug", DbType.String, content.Slug);
      database.AddInParameter(dbCommand, "Title", DbType.String, content.Title);
      database.AddInParameter(dbCommand, "Summary", DbType.Xml, content.Summary);
      database.AddInParameter(dbCommand, "Body", DbType.Xml, content.Body);
      database.AddInParameter(dbCommand, "Tags", DbType.String, content.TagString);
      database.AddInParameter(dbCommand, "MimeType", DbType.String, content.Type == ContentType.File ? ((File)content).MimeType : null);
      database.AddInParameter(dbCommand, "Size", DbType.Int32, content.Type == ContentType.File ? ((File)content).Size : (int?)null);
      database.AddInParameter(dbCommand, "Views", DbType.Int32, content.Views);
      database.AddInParameter(dbCommand, "SortIndex", DbType.Int16, content.SortIndex);
      database.AddInParameter(dbCommand, "AllowedChildren", DbType.Byte, content.AllowedChildren);
      database.AddInParameter(dbCommand, "Template", DbType.String, content.Template);
      database.AddInParameter(dbCommand, "AllowedTemplates", DbType.String, content.AllowedTemplatesString);
      database.AddInParameter(dbCommand, "Created", DbType.DateTime, content.Created);
      database.AddInParameter(dbCommand, "CreatedBy", DbType.Int32, content.CreatedBy);
      database.AddInParameter(dbCommand, "CreatedName", DbType.String, content.CreatedName);
      database.AddInParameter(dbCommand, "Modified", DbType.DateTime, content.Modified);
      database.AddInParameter(dbCommand, "ModifiedBy", DbType.Int32, content.ModifiedBy);
      database.AddInParameter(dbCommand, "ModifiedName", DbType.String, content.ModifiedName);
      database.AddInParameter(dbCommand, "ExternalName", DbType.String, content.Type == ContentType.Comment ? ((Comment)content).ExternalName : null);
      database.AddInParameter(dbCommand, "ExternalEmail", DbType.String, content.Type == ContentType.Comment ? ((Comment)content).ExternalEmail : null);
      database.AddInParameter(dbCommand, "ExternalUrl", DbType.String, content.Type == ContentType.Comment ? ((Comment)content).ExternalUrl : null);
      database.AddInParameter(dbCommand, "Visible", DbType.Boolean, content.Visible);
      database.AddInParameter(dbCommand, "VisibleFrom", DbType.DateTime, content.VisibleFrom);
      database.AddInParameter(dbCommand, "VisibleTo", DbType.DateTime, content.VisibleTo);
      database.AddInParameter(dbCommand, "Deleted", DbType.Boolean, content.Deleted);
      database.AddInParameter(dbCommand, "ChangeDescription", DbType.String, content.ChangeDescription);
      database.AddInParameter(dbCommand, "Attributes", DbType.Xml, content.Attributes.ToXml());
      database.AddInParameter(dbCommand, "Shared", DbType.Boolean, content.Type == ContentType.FeedPackage ? ((FeedPackage)content).IsShared : (bool?)null);
      database.AddInParameter(dbCommand, "SearchText", DbType.String, content.SearchText);
      database.AddInParameter(dbCommand, "ID", DbType.Int32, content.ID);
      // Version is bound as the byte array read by Fill, Insert or a previous Update.
      database.AddInParameter(dbCommand, "Version", DbType.Binary, content.Version);

      bool success = Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));

      // The new Version is fetched only after a successful update; on a conflict the object keeps
      // its old Version, so a retry keeps failing until the caller reloads.
      if (success)
      {
        dbCommand = database.GetSqlStringCommand(@"SELECT Version
FROM dbo.Content 
WHERE ID = @ID");
        database.AddInParameter(dbCommand, "ID", DbType.Int32, content.ID);
        content.Version = (byte[])database.ExecuteScalar(dbCommand);
      }

      return success;
    }

    /// <summary>
    /// Writes only the Attributes XML; it neither checks nor refreshes Version.
    /// </summary>
    internal static bool SetAttributes(Content content)
    {
      Database database = DatabaseHelper.CreateDatabase();
      DbCommand dbCommand = database.GetSqlStringCommand(@"UPDATE dbo.Content SET 
Attributes = @Attributes
WHERE ID = @ID");

      database.AddInParameter(dbCommand, "Attributes", DbType.Xml, content.Attributes.ToXml());
      database.AddInParameter(dbCommand, "ID", DbType.Int32, content.ID);

      return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
    }

    /// <summary>
    /// Writes only the three visibility columns; no Version check or refresh.
    /// </summary>
    internal static bool SetVisibility(Content content)
    {
      Database database = DatabaseHelper.CreateDatabase();
      DbCommand dbCommand = database.GetSqlStringCommand(@"UPDATE dbo.Content SET
  Visible = @Visible, 
  VisibleFrom = @VisibleFrom, 
  VisibleTo = @VisibleTo
WHERE ID = @ID");

      database.AddInParameter(dbCommand, "ID", DbType.Int32, content.ID);
      database.AddInParameter(dbCommand, "Visible", DbType.Boolean, content.Visible);
      database.AddInParameter(dbCommand, "VisibleFrom", DbType.DateTime, content.VisibleFrom);
      database.AddInParameter(dbCommand, "VisibleTo", DbType.DateTime, content.VisibleTo);

      return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
    }

    /// <summary>
    /// Rewrites the cached Tags column from the tag list that TagManager returns for the content.
    /// </summary>
    internal static bool RebuildTags(int ID)
    {
      Database database = DatabaseHelper.CreateDatabase();
      DbCommand dbCommand = database.GetSqlStringCommand(@"UPDATE dbo.Content
SET Tags = @Tags
WHERE ID = @ID");

      IList<string> tags = TagManager.Get(ID);
      // Joined with ", ", the same separator Fill splits on; an empty tag list stores an empty
      // string, not NULL.
      database.AddInParameter(dbCommand, "Tags", DbType.String, string.Join(", ", tags.ToArray()));
      database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);

      return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
    }

    /// <summary>
    /// Sets AllowedChildren and AllowedTemplates on one row, or with recursive on the row and its
    /// qualifying descendants.
    /// </summary>
    internal static bool SetAllowedChildren(int ID, bool recursive, ContentType children, string templates)
    {
      Database database = DatabaseHelper.CreateDatabase();
      string sqlCommand;

      if (recursive)
      {
        // Collects the node and all descendants into #TempChildren so the following UPDATE can
        // target them in one statement; the temp table is dropped at the end of the same batch.
        sqlCommand = @"WITH Hierarchy AS (
    SELECT c.ID, c.Deleted, c.Type, 1 as Depth
    FROM Content c
    WHERE ID = @ID
    UNION ALL
    SELECT c.ID, c.Deleted, c.Type, h.Depth + 1 as Depth
    FROM Content c JOIN Hierarchy h ON c.ParentId = h.Id
)
SELECT ID
INTO #TempChildren
FROM Hierarchy";
        // A user who is not an administrator only affects rows in the subtree where their
        // UserAccess mask contains every Administer bit; administrators affect every row that
        // passes the Deleted and Type filters.
        if (!UserManager.CurrentUser.IsAdmin)
        {
          sqlCommand += @"
JOIN UserAccess ON Hierarchy.ID = UserAccess.ContentID
WHERE UserAccess.UserID = @UserID
AND UserAccess.AccessMask & @AccessMask = @AccessMask
AND Deleted = 0
AND Type = 1;";
        }
        else
        {
          // Only non-deleted rows with Type = 1 are collected, whether or not the user is an
          // administrator.
          sqlCommand += @"                            
WHERE Deleted = 0
AND Type = 1;";
        }
        sqlCommand += @"
UPDATE dbo.Content 
SET AllowedTemplates = @Templates, AllowedChildren = @Children
WHERE ID IN (SELECT ID FROM #TempChildren);

DROP TABLE #TempChildren;";
      }
      else
      {
        // Non-recursive form: updates just the given row, with no access or type filter.
        sqlCommand = @"UPDATE dbo.Content 
SET AllowedTemplates = @Templates, AllowedChildren = @Children
WHERE ID = @ID";
      }

      DbCommand dbCommand = database.GetSqlStringCommand(sqlCommand);

      if (recursive)
      {
        // @UserID is only bound when the recursive SQL was built.
        database.AddInParameter(dbCommand, "UserID", DbType.Int32, UserManager.CurrentUser.ID);
      }
      if (!UserManager.CurrentUser.IsAdmin)
      {
        // The Administer mask is bound whenever the current user is not an administrator.
        database.AddInParameter(dbCommand, "AccessMask", DbType.Int32, AccessMask.Administer);
      }
      database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);
      database.AddInParameter(dbCommand, "Templates", DbType.String, templates);
      // The ContentType flags value is stored as a byte.
      database.AddInParameter(dbCommand, "Children", DbType.Byte, children);

      return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
    }

    /// <summary>
    /// Assigns SortIndex 1, 2, 3, ... to the items in list order, all or nothing.
    /// </summary>
    internal static bool SetSortOrder(IList<Content> content)
    {
      // Numbering starts at 1; for the list [ID 7, ID 3], row 7 gets 1 and row 3 gets 2.
      short sortIndex = 1;
      bool success = false;

      // An empty list touches no rows and reports success.
      if (content.Count > 0)
      {
        Database database = DatabaseHelper.CreateDatabase();
        // One command is prepared with typed parameters and reused; only the values change on each
        // iteration.
        DbCommand dbCommand = database.GetSqlStringCommand(@"UPDATE Content SET SortIndex=@SortIndex WHERE ID=@ID ");
        database.AddInParameter(dbCommand, "SortIndex", DbType.Int16);
        database.AddInParameter(dbCommand, "ID", DbType.Int32);

        // The updates run inside an ambient transaction, so they commit together or not at all.
        using (TransactionScope ts = new TransactionScope())
        {
          foreach (Content c in content)
          {
            database.SetParameterValue(dbCommand, "SortIndex", sortIndex);
            database.SetParameterValue(dbCommand, "ID", c.ID);

            success = Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));

            // An ID that matches no row stops the loop, leaving success false.
            if (!success) { break; }

            sortIndex++;
          }

          // Complete is only called when every update hit a row; otherwise disposing the scope
          // rolls back the earlier updates too.
          if (success)
          {
            ts.Complete();
          }
        }

        return success;
      }

      return true;
    }

    /// <summary>
    /// Soft delete: the row stays and is flagged, so Restore can undo it.
    /// </summary>
    internal static bool Delete(int ID)
    {
      Database database = DatabaseHelper.CreateDatabase();
      // Besides the flag, the modification stamp is set to the current user and UTC time.
      DbCommand dbCommand = database.GetSqlStringCommand(@"UPDATE dbo.Content SET 
  Deleted = 1,
  Modified = @Modified,
  ModifiedBy = @ModifiedBy,
  ModifiedName = @ModifiedName
FROM dbo.Content
WHERE ID = @ID");

      database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);
      database.AddInParameter(dbCommand, "Modified", DbType.DateTime, DateTime.UtcNow);
      database.AddInParameter(dbCommand, "ModifiedBy", DbType.Int32, UserManager.CurrentUser.ID);
      database.AddInParameter(dbCommand, "ModifiedName", DbType.String, UserManager.CurrentUser.Name);

      return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
    }

    /// <summary>
    /// Hard delete of a single content row.
    /// </summary>
    internal static bool Remove(int ID)
    {
      Database database = DatabaseHelper.CreateDatabase();
      // References to the content from dbo.[User].ContentID are cleared first, in the same batch,
      // so no user row still points at the removed content.
      DbCommand dbCommand = database.GetSqlStringCommand(@"UPDATE dbo.[User]
SET ContentID = NULL
WHERE ContentID = @ID

DELETE FROM dbo.Content
FROM dbo.Content
WHERE ID = @ID");

      database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);

      return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
    }

    /// <summary>
    /// Deletes every rating for the content; the cached Content.Rating column is left as it was.
    /// </summary>
    internal static bool RemoveRating(int contentID)
    {
      Database database = DatabaseHelper.CreateDatabase();
      DbCommand dbCommand = database.GetSqlStringCommand(@"DELETE FROM dbo.Rating
WHERE ContentID = @ContentID");

      database.AddInParameter(dbCommand, "ContentID", DbType.Int32, contentID);

      return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
    }

    /// <summary>
    /// Clears the soft-delete flag only; the Modified fields set by Delete remain.
    /// </summary>
    internal static bool Restore(int ID)
    {
      Database database = DatabaseHelper.CreateDatabase();
      DbCommand dbCommand = database.GetSqlStringCommand(@"UPDATE dbo.Content
SET Deleted = 0
WHERE ID = @ID");

      database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);

      return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
    }

    /// <summary>
    /// Gets the content with the specified ID.
    /// <returns>Not deleted content with the specified ID.</returns>
    /// </summary>
    internal static Content Get(int ID)
    {
      // Deleted content is excluded by passing false.
      return Get(ID, false);
    }

    /// <summary>
    /// Gets the content with the specified ID.
    /// <returns>The content with the specified ID. If deleted is false, will only return not deleted content.</returns>
    /// </summary>
    internal static Content Get(int ID, bool deleted)
    {
      Content content = null;

      Database database = DatabaseHelper.CreateDatabase();
      // Placeholders: {0} prefixes the AccessMask column, {1}-{3} add the access join, mask test
      // and visibility test, {4} the comment-count join, and {5} is always empty here. Column
      // order must match the indices Fill reads.
      string sqlCommand = @"SELECT ID, ParentID, Type, Slug, Title, Summary, Body, Tags, MimeType, Size, Rating, Views, SortIndex,
         AllowedChildren, Template, AllowedTemplates, Created, CreatedBy, CreatedName, Modified, ModifiedBy, ModifiedName, 
         ExternalName, ExternalEmail, ExternalUrl, Visible, VisibleFrom, VisibleTo, Deleted, Version, ChangeDescription, Attributes, Shared, Likes, 
         {0}AccessMask,
         ISNULL(Comments.Count, 0) AS CommentCount
FROM dbo.Content
{1} {2} {3}
{4}
{5}
WHERE ID = @ID";

      // Without this condition a soft-deleted row is returned as well.
      if (!deleted)
      {
        sqlCommand += @"
AND Deleted = 0";
      }

      DbCommand dbCommand = database.GetSqlStringCommand(sqlCommand);

      if (UserManager.CurrentUser.IsAdmin)
      {
        // For administrators there is no UserAccess join, so {0} turns AccessMask into an alias
        // for a constant full mask, keeping the column at the index Fill expects.
        dbCommand.CommandText = string.Format(dbCommand.CommandText, "CAST(" + (byte)AccessMask.All + " AS TINYINT) AS ", "", "", "", JOIN_COMMENTS, "");
      }
      else
      {
        // Other users get the inner access join, so the result is null when they have no
        // UserAccess row, lack the Read bits, or the content is not visible to them.
        dbCommand.CommandText = string.Format(dbCommand.CommandText, "", JOIN_ACCESS_CONTROL, AND_ACCESS_CONTROL, AND_VISIBILITY_CHECK, JOIN_COMMENTS, "");
        database.AddInParameter(dbCommand, "AccessMask", DbType.Byte, AccessMask.Read);
      }

      // @UserID is bound in both cases; only the non-administrator SQL refers to it.
      database.AddInParameter(dbCommand, "UserID", DbType.Int32, UserManager.CurrentUser.ID);
      database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);

      using (IDataReader dr = database.ExecuteReader(dbCommand))
      {
        // Fill reads at most one row and leaves content null when there is none.
        Fill(dr, ref content);
      }

      return content;
    }

    /// <summary>
    /// Counts non-deleted children of one type under a parent, grouped by year and month of
    /// creation, newest month first.
    /// </summary>
    internal static IList<ContentArchive> GetArchive(int parentID, ContentType type)
    {
      IList<ContentArchive> archives = new List<ContentArchive>();

      Database database = DatabaseHelper.CreateDatabase();
      DbCommand dbCommand = database.GetSqlStringCommand(@"SELECT DATEPART(year, Created) AS Year, DATEPART(month, Created) AS Month, COUNT(Created) AS Items
FROM dbo.Content
{0} {1} {2}
WHERE Type = @Type 
AND ParentID = @ParentID
AND Deleted = 0
GROUP BY DATEPART(year, Created), DATEPART(month, Created)
ORDER BY DATEPART(year, Created) DESC, DATEPART(month, Created) DESC");

      // apply access control if user is not an administrator
      if (UserManager.CurrentUser.IsAdmin)
        dbCommand.CommandText = string.Format(dbCommand.CommandText, "", "", "");
      else
      {
        // Users who are not administrators only count children they may read and can see.
        dbCommand.CommandText = string.Format(dbCommand.CommandText, JOIN_ACCESS_CONTROL, AND_ACCESS_CONTROL, AND_VISIBILITY_CHECK);
        database.AddInParameter(dbCommand, "UserID", DbType.Int32, UserManager.CurrentUser.ID);
        database.AddInParameter(dbCommand, "AccessMask", DbType.Byte, AccessMask.Read);
      }

      database.AddInParameter(dbCommand, "Type", DbType.Byte, type);
      database.AddInParameter(dbCommand, "ParentID", DbType.Int32, parentID);

      using (IDataReader dr = database.ExecuteReader(dbCommand))
      {
        while (dr.Read())
        {
          // DATEPART and COUNT both produce int columns, so GetInt32 applies to all three.
          archives.Add(new ContentArchive() { Year = dr.GetInt32(0), Month = dr.GetInt32(1), Count = dr.GetInt32(2) });
        }
      }

      return archives;
    }

    /// <summary>
    /// Same query and access rules as Get, matched by Slug and always excluding deleted rows; if
    /// several rows match, only the first one read is returned.
    /// </summary>
    internal static Content GetBySlug(string slug)
    {
      Content content = null;

      Database database = DatabaseHelper.CreateDatabase();
      DbCommand dbCommand = database.GetSqlStringCommand(@"SELECT ID, ParentID, Type, Slug, Title, Summary, Body, Tags, MimeType, Size, Rating, Views, SortIndex,
         AllowedChildren, Template, AllowedTemplates, Created, CreatedBy, CreatedName, Modified, ModifiedBy, ModifiedName, 
         ExternalName, ExternalEmail, ExternalUrl, Visible, VisibleFrom, VisibleTo, Deleted, Version, ChangeDescription, Attributes, Shared, Likes, 
         {0}AccessMask,
         ISNULL(Comments.Count, 0) AS CommentCount
FROM dbo.Content
{1} {2} {3}
{4}
{5}
WHERE Slug = @Slug
AND Deleted = 0");

      // apply access control if user is not an administrator
      if (UserManager.CurrentUser.IsAdmin)
      {
        dbCommand.CommandText = string.Format(dbCommand.CommandText, "CAST(" + (byte)AccessMask.All + " AS TINYINT) AS ", "", "", "", JOIN_COMMENTS, "");
      }
      else
      {
        dbCommand.CommandText = string.Format(dbCommand.CommandText, "", JOIN_ACCESS_CONTROL, AND_ACCESS_CONTROL, AND_VISIBILITY_CHECK, JOIN_COMMENTS, "");
        database.AddInParameter(dbCommand, "AccessMask", DbType.Byte, AccessMask.Read);
      }

      database.AddInParameter(dbCommand, "UserID", DbType.Int32, UserManager.CurrentUser.ID);
      database.AddInParameter(dbCommand, "Slug", DbType.String, slug);

      using (IDataReader dr = database.ExecuteReader(dbCommand))
      {
        Fill(dr, ref content);
      }

      return content;
    }

    /// <summary>
    /// Counts content of a type in one of three modes, chosen in order: by creator when userID is
    /// given, over the whole table when parentID is also null, otherwise among the children of
    /// parentID.
    /// </summary>
    internal static int GetCount(int? parentID, int? userID, ContentType type)
    {
      Database database = DatabaseHelper.CreateDatabase();
      DbCommand dbCommand = database.GetSqlStringCommand(@"
SELECT COUNT(*)");

      // The creator mode ignores parentID, counts only non-deleted rows, and applies no access
      // filter.
      if (userID != null)
      {
        dbCommand.CommandText += @"
FROM dbo.Content
WHERE CreatedBy = @CreatedBy
AND Type = @Type
AND DELETED = 0";
        database.AddInParameter(dbCommand, "CreatedBy", DbType.Int32, userID);
      }
      else if (parentID == null)
      {
        // With neither argument the count covers every row of the type, deleted ones included,
        // without an access filter.
        dbCommand.CommandText += @"
FROM dbo.Content
WHERE Type = @Type";
      }
      else
      {
        // Only the children mode applies the access and visibility filter for users who are not
        // administrators.
        dbCommand.CommandText += @"
FROM dbo.Content
{0} {1} {2}
WHERE ParentID = @ParentID
AND Type = @Type
AND Deleted = 0";
        if (UserManager.CurrentUser.IsAdmin)
          dbCommand.CommandText = string.Format(dbCommand.CommandText, "", "", "");
        else
        {
          dbCommand.CommandText = string.Format(dbCommand.CommandText, JOIN_ACCESS_CONTROL, AND_ACCESS_CONTROL, AND_VISIBILITY_CHECK);
          database.AddInParameter(dbCommand, "UserID", DbType.Int32, UserManager.CurrentUser.ID);
          database.AddInParameter(dbCommand, "AccessMask", DbType.Byte, AccessMask.Read);
        }
        database.AddInParameter(dbCommand, "ParentID", DbType.Int32, parentID);
      }

      database.AddInParameter(dbCommand, "Type", DbType.Byte, type);

      // COUNT(*) returns an int, so ExecuteScalar can be unboxed directly.
      return (int)database.ExecuteScalar(dbCommand);
    }

    /// <summary>
    /// Pages through top-level Article rows, optionally filtered by title, and returns the page
    /// together with the total count.
    /// </summary>
    internal static PagedList<Article> GetWikis(string query, int pageIndex, int pageSize, ref int count)
    {
      IList<Content> content = new List<Content>();

      Database database = DatabaseHelper.CreateDatabase();
      // The page is taken as rows startRow+1 through maxRows; for pageIndex 2 and pageSize 10, TOP
      // 30 rows are numbered and rows 21 to 30 are returned.
      int startRow = pageIndex * pageSize;
      int maxRows = startRow + pageSize;
      // With maxRows at or below zero no TOP clause is added, so the CTE numbers every matching
      // row.
      string topRows = maxRows <= 0 ? "" : " TOP " + maxRows;
      string sortExpression = "Title";

      DbCommand dbCommand = database.GetSqlStringCommand(@"WITH PageIndex AS (
  SELECT{0} ROW_NUMBER() OVER (ORDER BY {1}) RowNumber, 
         ID, ParentID, Type, Slug, Title, Summary, Body, Tags, MimeType, Size, Rating, Views, SortIndex,
         AllowedChildren, Template, AllowedTemplates, Created, CreatedBy, CreatedName, Modified, ModifiedBy, ModifiedName, 
         ExternalName, ExternalEmail, ExternalUrl, Visible, VisibleFrom, VisibleTo, Deleted, Version, ChangeDescription, Attributes, Shared, Likes,  
         {2}AccessMask,
         ISNULL(Comments.Count, 0) AS CommentCount
  FROM dbo.Content
  {3} {4} {5}
  {6}
  {7}   
  WHERE {8}
)
SELECT ID, ParentID, Type, Slug, Title, Summary, Body, Tags, MimeType, Size, Rating, Views, SortIndex,
       AllowedChildren, Template, AllowedTemplates, Created, CreatedBy, CreatedName, Modified, ModifiedBy, ModifiedName, 
       ExternalName, ExternalEmail, ExternalUrl, Visible, VisibleFrom, VisibleTo, Deleted, Version, ChangeDescription, Attributes, Shared, Likes, 
       AccessMask,
       CommentCount
FROM PageIndex
WHERE RowNumber > @StartRow;
");
      // Do these tests if the count has not been supplied
      if (count == 0)
      {
        // A caller passing count 0 gets a second result set with the total; a non-zero count is
        // trusted and returned unchanged.
        dbCommand.CommandText +=
@"

SELECT COUNT(*) TotalRowCount
FROM dbo.Content
{3} {4} {5}
{6}
{7}
WHERE {8}";
      }

      // The type filter uses the numeric value of ContentType.Article directly in the SQL text.
      string whereClause = "Type = " + (byte)ContentType.Article;

      if (!string.IsNullOrEmpty(query))
      {
        whereClause += @"
AND (Title LIKE @Query)";
        // The term is wrapped in % for a contains match; % or _ typed by the user also act as LIKE
        // wildcards.
        database.AddInParameter(dbCommand, "Query", DbType.String, string.Format("%{0}%", query));
      }
      
      // Only rows with no parent, no template and not deleted are listed.
      whereClause += @"
AND ParentID IS NULL
AND Template IS NULL
AND Deleted = 0";
      

      // apply access control if user is not an administrator (max performance)
      if (UserManager.CurrentUser.IsAdmin)
      {
        // Argument positions follow the placeholders: {0} TOP, {1} ORDER BY, {2} AccessMask
        // prefix, {3}-{5} access pieces, {6} comment join, {7} empty, {8} the WHERE text.
        dbCommand.CommandText = string.Format(dbCommand.CommandText, topRows, sortExpression, "CAST(" + (byte)AccessMask.All + " AS TINYINT) AS ", "", "", "", JOIN_COMMENTS, "", whereClause);
      }
      else
      {
        dbCommand.CommandText = string.Format(dbCommand.CommandText, topRows, sortExpression, "", JOIN_ACCESS_CONTROL, AND_ACCESS_CONTROL, AND_VISIBILITY_CHECK, JOIN_COMMENTS, "", whereClause);
        database.AddInParameter(dbCommand, "AccessMask", DbType.Byte, AccessMask.Read);
      }

      database.AddInParameter(dbCommand, "UserID", DbType.Int32, UserManager.CurrentUser.ID);
      database.AddInParameter(dbCommand, "StartRow", DbType.Int32, startRow);

      using (IDataReader dr = database.ExecuteReader(dbCommand))
      {
        Fill(dr, content);

        // NextResult only succeeds when the count statement was appended, so a supplied count is
        // kept.
        if (dr.NextResult())
        {
          if (dr.Read())
          {
            count = dr.GetInt32(0);
          }
        }
      }

      // Every row passed the Article type filter, and Fill builds Article instances for that type,
      // so the cast holds.
      return new PagedList<Article>(content.Cast<Article>().ToList(), pageIndex, pageSize, count);
    }

    /// <summary>
    /// Gets the contents descendants.
    /// </summary>
    /// <param name="ID">Content ID</param>
    /// <param name="depth">Maximum Depth</param>
    /// <param name="mask">Access Mask of the calling user</param>
    /// <returns>A collection of Content</returns>
    internal static IList<Content> GetDescendants(int ID, int depth, AccessMask mask, ContentType type, bool includeDeleted)
    {
      IList<Content> content = new List<Content>();

      Database database = DatabaseHelper.CreateDatabase();
      // The CTE includes the start node at Depth 1 and each child at its parent's depth plus one.
      // Lineage appends each level's SortIndex as binary, so ORDER BY Lineage yields depth-first
      // tree order with siblings ordered by SortIndex, and ID breaking ties.
      DbCommand dbCommand = database.GetSqlStringCommand(@"WITH Hierarchy AS (
  SELECT c.*, 1 as Depth, CAST(SortIndex AS varbinary(400)) AS Lineage
  FROM Content c
  WHERE ID = @ID
  UNION ALL
  SELECT c.*, h.Depth + 1 as Depth, CAST(h.Lineage + CAST(c.SortIndex AS BINARY(4)) AS VARBINARY(400)) AS Lineage
  FROM Content c JOIN Hierarchy h ON c.ParentId = h.Id
)
SELECT ID, ParentID, Type, Slug, Title, Summary, Body, Tags, MimeType, Size, Rating, Views, SortIndex,
       AllowedChildren, Template, AllowedTemplates, Created, CreatedBy, CreatedName, Modified, ModifiedBy, ModifiedName, 
       ExternalName, ExternalEmail, ExternalUrl, Visible, VisibleFrom, VisibleTo, Deleted, Version, ChangeDescription, Attributes, Shared, Likes, 
       {0}AccessMask,
       ISNULL(Comments.Count, 0) AS CommentCount
FROM Hierarchy
{1} {2} {3}
{4}
{5}
{6}
ORDER BY Lineage, ID");

      // The collected conditions are placed into placeholder {6}.
      IList<string> whereClause = new List<string>();

      // A depth of zero or less means no depth limit.
      if (depth > 0)
      {
        whereClause.Add("Depth <= @Depth");
        database.AddInParameter(dbCommand, "Depth", DbType.Int32, depth);
      }

      if (!includeDeleted)
      {
        whereClause.Add("Deleted = 0");
      }

      // A null type condition, as for ContentType.All, adds no type filter.
      string typeCondition = GetTypeCondition(type);

      if (typeCondition != null)
      {
        whereClause.Add(typeCondition);
      }

      // apply access control if user is not an administrator
      if (UserManager.CurrentUser.IsAdmin)
        dbCommand.CommandText = string.Format(dbCommand.CommandText, "CAST(" + (byte)AccessMask.All + " AS TINYINT) AS ", "", "", "", JOIN_COMMENTS, "", whereClause.ToWhereClause()).Replace("Content.ID", "Hierarchy.ID");
      else if (mask == AccessMask.None)
      {
        whereClause.Add(AND_VISIBILITY_CHECK.Substring(4));
        dbCommand.CommandText = string.Format(dbCommand.CommandText, "", JOIN_ACCESS_CONTROL, "", "", JOIN_COMMENTS, "", whereClause.ToWhereClause()).Replace("Content.ID", "Hierarchy.ID");
      }
      else
      {
        // Otherwise both the mask test and the visibility test become part of the access join
        // condition.
        dbCommand.CommandText = string.Format(dbCommand.CommandText, "", JOIN_ACCESS_CONTROL, AND_ACCESS_CONTROL, AND_VISIBILITY_CHECK, JOIN_COMMENTS, "", whereClause.ToWhereClause()).Replace("Content.ID", "Hierarchy.ID");
        database.AddInParameter(dbCommand, "AccessMask", DbType.Int32, mask);
      }

      database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);
      database.AddInParameter(dbCommand, "UserID", DbType.Int32, UserManager.CurrentUser.ID);

      using (IDataReader dr = database.ExecuteReader(dbCommand))
      {
        Fill(dr, content);
      }

      return content;
    }

    /// <summary>
    /// Pages through non-deleted content created or last modified by a given user, newest first.
    /// </summary>
    internal static PagedList<Content> GetForUser(int userID, ContentType contentType, ChangeItemType changeItemType, int pageIndex, int pageSize, ref int count)
    {
      IList<Content> content = new List<Content>();

      Database database = DatabaseHelper.CreateDatabase();
      int startRow = pageIndex * pageSize;
      int maxRows = startRow + pageSize;
      string topRows = maxRows <= 0 ? "" : " TOP " + maxRows;
      // Sorting follows the chosen relation: Modified DESC for ModifiedBy, Created DESC otherwise.
      string sortExpression = changeItemType == ChangeItemType.ModifiedBy ? "Modified DESC" : "Created DESC";
      // ContentType.All adds no type filter; any other type becomes an AND condition from
      // GetTypeCondition.
      string contentTypeWhereClause = contentType == ContentType.All ? "" : "AND " + GetTypeCondition(contentType);

      // {8} receives changeItemType.ToString() as the column compared with @ForUserID, so enum
      // member names must equal column names such as ModifiedBy. The visibility test ({5}) is
      // placed after the WHERE here, where its leading " AND" extends the WHERE clause.
      DbCommand dbCommand = database.GetSqlStringCommand(@"WITH PageIndex AS (
  SELECT{0} ROW_NUMBER() OVER (ORDER BY {1}) RowNumber, 
         ID, ParentID, Type, Slug, Title, Summary, Body, Tags, MimeType, Size, Rating, Views, SortIndex,
         AllowedChildren, Template, AllowedTemplates, Created, CreatedBy, CreatedName, Modified, ModifiedBy, ModifiedName, 
         ExternalName, ExternalEmail, ExternalUrl, Visible, VisibleFrom, VisibleTo, Deleted, Version, ChangeDescription, Attributes, Shared, Likes, 
         {2}AccessMask,
         ISNULL(Comments.Count, 0) AS CommentCount
  FROM dbo.Content
  {3} {4}
  {6}
  {7}
  WHERE {8} = @ForUserID
  AND Deleted = 0
  {9}
  {5}
)
SELECT ID, ParentID, Type, Slug, Title, Summary, Body, Tags, MimeType, Size, Rating, Views, SortIndex,
       AllowedChildren, Template, AllowedTemplates, Created, CreatedBy, CreatedName, Modified, ModifiedBy, ModifiedName, 
       ExternalName, ExternalEmail, ExternalUrl, Visible, VisibleFrom, VisibleTo, Deleted, Version, ChangeDescription, Attributes, Shared, Likes, 
       AccessMask,
       CommentCount
FROM PageIndex
WHERE RowNumber > @StartRow;
");
      // Do these tests if the count has not been supplied
      if (count == 0)
      {
        // Appended only when the caller passed count 0; it repeats the same joins and filters so
        // the total matches the paged rows.
        dbCommand.CommandText += @"
SELECT COUNT(*) TotalRowCount
FROM dbo.Content
{3} {4}
{6}
{7}
WHERE {8} = @ForUserID
AND Deleted = 0
{9}
{5};";
      }

      database.AddInParameter(dbCommand, "UserID", DbType.Int32, UserManager.CurrentUser.ID);
      database.AddInParameter(dbCommand, "StartRow", DbType.Int32, startRow);
      database.AddInParameter(dbCommand, "ForUserID", DbType.Int32, userID);

      // apply access control if user is not an administrator
      if (UserManager.CurrentUser.IsAdmin)
        dbCommand.CommandText = string.Format(dbCommand.CommandText, topRows, sortExpression, "CAST(" + (byte)AccessMask.All + " AS TINYINT) AS ", "", "", "", JOIN_COMMENTS, "", changeItemType.ToString(), contentTypeWhereClause);
      else
      {
        dbCommand.CommandText = string.Format(dbCommand.CommandText, topRows, sortExpression, "", JOIN_ACCESS_CONTROL, AND_ACCESS_CONTROL, AND_VISIBILITY_CHECK, JOIN_COMMENTS, "", changeItemType.ToString(), contentTypeWhereClause);
        database.AddInParameter(dbCommand, "AccessMask", DbType.Byte, AccessMask.Read);
      }

      // Paging follows the same startRow and TOP arithmetic as GetWikis.
      using (IDataReader dr = database.ExecuteReader(dbCommand))
      {
        Fill(dr, content);

        if (dr.NextResult())
        {
          if (dr.Read())
          {
            count = dr.GetInt32(0);
          }
        }
      }

      return new PagedList<Content>(content.Cast<Content>().ToList(), pageIndex, pageSize, count);
    }

    /// <summary>
    /// Returns the ancestors of a content node, root first, excluding the node itself and deleted
    /// ancestors.
    /// </summary>
    internal static IList<Content> GetParents(int ID, AccessMask mask)
    {
      IList<Content> content = new List<Content>();

      Database database = DatabaseHelper.CreateDatabase();
      // The walk goes upward: each step joins the row whose Id is the current ParentId, and Depth
      // decreases. For node 10 under 5 under root 1, depths are 1, 0, -1, so ORDER BY Depth lists
      // 1 then 5 after node 10 is filtered out.
      DbCommand dbCommand = database.GetSqlStringCommand(@"WITH Hierarchy AS (
   SELECT c.*, 1 as Depth
   FROM Content c
   WHERE ID = @ID
   UNION ALL
   SELECT c.*, h.Depth - 1 as Depth
   FROM Content c JOIN Hierarchy h ON h.ParentId = c.Id
)
SELECT ID, ParentID, Type, Slug, Title, Summary, Body, Tags, MimeType, Size, Rating, Views, SortIndex,
       AllowedChildren, Template, AllowedTemplates, Created, CreatedBy, CreatedName, Modified, ModifiedBy, ModifiedName, 
       ExternalName, ExternalEmail, ExternalUrl, Visible, VisibleFrom, VisibleTo, Deleted, Version, ChangeDescription, Attributes, Shared, Likes, 
       {0}AccessMask,
       ISNULL(Comments.Count, 0) AS CommentCount
FROM Hierarchy
{1} {2} {3}
{4}
{5}
{6}
ORDER BY Depth");

      IList<string> whereClause = new List<string>();
      // Removes the start node, which the CTE always includes.
      whereClause.Add("ID <> @ID");
      // Deleted ancestors are dropped from the result, but the walk still continues through them
      // to their own parents.
      whereClause.Add("Deleted = 0");

      database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);
      database.AddInParameter(dbCommand, "UserID", DbType.Int32, UserManager.CurrentUser.ID);

      // apply access control if user is not an administrator (max performance)
      if (UserManager.CurrentUser.IsAdmin)
        dbCommand.CommandText = string.Format(dbCommand.CommandText, "CAST(" + (byte)AccessMask.All + " AS TINYINT) AS ", "", "", "", JOIN_COMMENTS, "", whereClause.ToWhereClause()).Replace("Content.ID", "Hierarchy.ID");
      else if (mask == AccessMask.None)
      {
        whereClause.Add(AND_VISIBILITY_CHECK.Substring(4));
        dbCommand.CommandText = string.Format(dbCommand.CommandText, "", JOIN_ACCESS_CONTROL, "", "", JOIN_COMMENTS, "", whereClause.ToWhereClause()).Replace("Content.ID", "Hierarchy.ID");
      }
      else
      {
        dbCommand.CommandText = string.Format(dbCommand.CommandText, "", JOIN_ACCESS_CONTROL, AND_ACCESS_CONTROL, AND_VISIBILITY_CHECK, JOIN_COMMENTS, "", whereClause.ToWhereClause()).Replace("Content.ID", "Hierarchy.ID");
        database.AddInParameter(dbCommand, "AccessMask", DbType.Byte, mask);
      }

      using (IDataReader dr = database.ExecuteReader(dbCommand))
      {
        Fill(dr, content);
      }

      return content;
    }

    /// <summary>
    /// Returns the user's stored rating for the content; with no rating ExecuteScalar gives null,
    /// which Convert.ToInt32 turns into 0.
    /// </summary>
    internal static int GetRating(int contentID, int userID)
    {
      Database database = DatabaseHelper.CreateDatabase();
      DbCommand dbCommand = database.GetSqlStringCommand(@"
SELECT [Value]
FROM Rating
WHERE ContentID = @ContentID
AND UserID = @UserID");

      database.AddInParameter(dbCommand, "ContentID", DbType.Int32, contentID);
      database.AddInParameter(dbCommand, "UserID", DbType.Int32, userID);

      return Convert.ToInt32(database.ExecuteScalar(dbCommand));
    }

    /// <summary>
    /// Builds one SQL batch from the Query object: optional subtree temp table, optional full-text
    /// and tag joins, a WHERE clause and sort expression, and optional paging with a total count.
    /// The total is written back to query.Count.
    /// </summary>
    internal static PagedList<Content> Search(Query query)
    {
      IList<Content> content = new List<Content>();

      StringBuilder statement = new StringBuilder();
      // Placeholders: {0} AccessMask prefix, {1} subtree join, {2} access join, {3} comment join,
      // {4} always empty, {5} full-text join, {6} tag join, {7} WHERE clause; {8} for the sort is
      // added below.
      statement.AppendLine(@"SELECT ID, ParentID, Type, Slug, Title, Summary, Body, Tags, MimeType, Size, Rating, Views, SortIndex,
         AllowedChildren, Template, AllowedTemplates, Created, CreatedBy, CreatedName, Modified, ModifiedBy, ModifiedName, 
         ExternalName, ExternalEmail, ExternalUrl, Visible, VisibleFrom, VisibleTo, Deleted, Version, ChangeDescription, Attributes, Shared, Likes, 
         {0}AccessMask,
         ISNULL(Comments.Count, 0) AS CommentCount
FROM dbo.Content
{1}
{2}
{3}
{4}
{5}
{6}
{7}");

      int startRow = query.PageIndex * query.PageSize;
      int maxRows = startRow + query.PageSize;
      if (query.Paging)
      {
        // Index 7 is just after "SELECT ", so this turns the select into a numbered TOP query. It
        // must run before the WITH prefix is inserted at position 0, which would shift that index.
        statement.Insert(7, "TOP " + maxRows + " ROW_NUMBER() OVER (ORDER BY {8}) RowNumber, ");
        statement.Insert(0, "WITH PageIndex AS (" + Environment.NewLine);
        statement.AppendLine(@")
SELECT ID, ParentID, Type, Slug, Title, Summary, Body, Tags, MimeType, Size, Rating, Views, SortIndex,
       AllowedChildren, Template, AllowedTemplates, Created, CreatedBy, CreatedName, Modified, ModifiedBy, ModifiedName, 
       ExternalName, ExternalEmail, ExternalUrl, Visible, VisibleFrom, VisibleTo, Deleted, Version, ChangeDescription, Attributes, Shared, Likes, 
       AccessMask,
       CommentCount
FROM PageIndex
WHERE RowNumber > @StartRow;");

        // As in GetWikis, a count of 0 asks for the total as a second result set; otherwise the
        // caller's count is kept.
        if (query.Count == 0)
        {
          statement.AppendLine(@"
SELECT COUNT(*) TotalRowCount
FROM dbo.Content
{1}
{2}
{3}
{4}
{5}
{6}
{7};
");
        }
      }
      else
      {
        // Without paging the rows are simply ordered and all matches are returned.
        statement.AppendLine("ORDER BY {8}");
      }

      if (query.ParentID != null && query.Deep)
      {
        // For a deep search the parent and all its descendants are first copied into #SubTree.
        // This statement ends with a semicolon, which the following WITH PageIndex requires, and
        // the table is dropped at the end of the batch.
        statement.Insert(0, @"WITH SubTree AS (
  SELECT Content.ID
  FROM dbo.Content
  WHERE ID = @ParentID
  UNION ALL
  SELECT Content.ID
  FROM dbo.Content JOIN SubTree ON Content.ParentId = SubTree.Id
)
SELECT ID as SID
INTO dbo.#SubTree
FROM SubTree;

");
        statement.AppendLine(@"DROP TABLE dbo.#SubTree;");
      }

      string allOrSingleType = UserManager.CurrentUser.IsAdmin ? "CAST(" + (byte)AccessMask.All + " AS TINYINT) AS " : string.Empty;
      string innerJoinSubtree = query.ParentID != null && query.Deep ? "JOIN dbo.#SubTree ON #SubTree.SID = Content.ID" : string.Empty;
      // Users who are not administrators need a UserAccess row with every bit of query.AccessMask;
      // visibility is added separately by GetWhereClause.
      string innerJoinAccessControl = !UserManager.CurrentUser.IsAdmin ? "JOIN UserAccess ON UserAccess.ContentID = Content.ID AND UserAccess.UserID = @UserID " + " AND UserAccess.AccessMask & @AccessMask = @AccessMask" : string.Empty;
      string innerJoinComment = JOIN_COMMENTS;
      string childOnlyParent = string.Empty;
      // A full-text search joins CONTAINSTABLE on the row key; its Rank column is what
      // GetSortExpression sorts by when Text is set.
      string innerJoinContainsTable = query.Text != null ? "JOIN CONTAINSTABLE(dbo.Content, *, @Query, LANGUAGE @Language) Result ON Content.Id = Result.[Key]" : string.Empty;
      string innerJoinTag = string.Empty;

      // A single tag, taken from Tag or from a one-element Tags list, is matched by joining Tag;
      // GetWhereClause adds the matching Tag.Name condition.
      if (query.Tag != null || (query.Tags != null && query.Tags.Count == 1))
        innerJoinTag = "INNER JOIN Tag ON Content.ID = Tag.ContentID";

      string whereClause = GetWhereClause(query);
      string sortExpression = GetSortExpression(query);

      Database database = DatabaseHelper.CreateDatabase();
      DbCommand sqlCommand = database.GetSqlStringCommand(string.Format(statement.ToString(),
        allOrSingleType, innerJoinSubtree, innerJoinAccessControl, innerJoinComment, childOnlyParent, innerJoinContainsTable, innerJoinTag, whereClause, sortExpression));

      database.AddInParameter(sqlCommand, "UserID", DbType.Int32, UserManager.CurrentUser.ID);

      if (query.ParentID != null)
      {
        database.AddInParameter(sqlCommand, "ParentID", DbType.Int32, query.ParentID);
      }

      if (query.Text != null)
      {
        // The raw text is normalized for CONTAINSTABLE, and the extracted terms are stored on the
        // query for the caller.
        FullTextSearch fts = new FullTextSearch(query.Text, FullTextSearchOptions.TrimPrefixAll);
        query.SearchTerms = fts.SearchTerms;

        database.AddInParameter(sqlCommand, "Query", DbType.String, fts.NormalForm);
        // The full-text language comes from settings, falling back to "Swedish".
        database.AddInParameter(sqlCommand, "Language", DbType.String, SettingsManager.Get("FullTextLanguage", "Swedish"));
      }

      if (query.Tag != null || (query.Tags != null && query.Tags.Count == 1))
      {
        // Tag takes precedence over Tags when both are set.
        database.AddInParameter(sqlCommand, "TagName", DbType.String, query.Tag ?? query.Tags[0]);
      }
      else if (query.Tags != null && query.Tags.Count > 1)
      {
        for (int i = 0; i < query.Tags.Count; i++)
        {
          // Parameter names Tags_0 to Tags_n-1 match the names GetWhereClause puts into its IN
          // list.
          database.AddInParameter(sqlCommand, "Tags_" + i, DbType.String, query.Tags[i]);
        }
      }
      if (query.FromDate != null)
      {
        database.AddInParameter(sqlCommand, "FromDate", DbType.DateTime, query.FromDate);
      }

      if (query.ToDate != null)
      {
        database.AddInParameter(sqlCommand, "ToDate", DbType.DateTime, query.ToDate);
      }

      // Administrators have no access join, so @AccessMask is only bound for other users.
      if (!UserManager.CurrentUser.IsAdmin)
      {
        database.AddInParameter(sqlCommand, "AccessMask", DbType.Int32, query.AccessMask);
      }

      if (query.Paging)
      {
        database.AddInParameter(sqlCommand, "StartRow", DbType.Int32, startRow);
      }

      using (IDataReader dr = database.ExecuteReader(sqlCommand))
      {
        Fill(dr, content);

        // The total comes from the count result set when there is one; an unpaged search counts
        // the rows it returned; a paged search with a supplied count leaves query.Count unchanged.
        if (dr.NextResult() && dr.Read())
        {
          query.Count = dr.GetInt32(0);
        }
        else if (!query.Paging)
        {
          query.Count = content.Count;
        }
      }

      return new PagedList<Content>(content, query.PageIndex, query.PageSize, query.Count);
    }

    /// <summary>
    /// Stores the Space enum value as a byte on one content row.
    /// </summary>
    internal static bool SetSpace(int ID, Space space)
    {
      Database database = DatabaseHelper.CreateDatabase();
      DbCommand dbCommand = database.GetSqlStringCommand(@"UPDATE dbo.Content
SET Space = @Space
WHERE ID = @ID");

      database.AddInParameter(dbCommand, "Space", DbType.Byte, (byte)space);
      database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);

      int result = database.ExecuteNonQuery(dbCommand);
      return Convert.ToBoolean(result);
    }

    /// <summary>
    /// Returns the integer full-text population status that SQL Server reports for dbo.Content
    /// through OBJECTPROPERTYEX.
    /// </summary>
    internal static int GetFulltextPopulateStatus()
    {
      Database database = DatabaseHelper.CreateDatabase();
      DbCommand dbCommand = database.GetSqlStringCommand(@"SELECT OBJECTPROPERTYEX(OBJECT_ID(N'dbo.Content'), 'TableFulltextPopulateStatus') AS TableFulltextPopulateStatus");

      return Convert.ToInt32(database.ExecuteScalar(dbCommand));
    }

    internal static bool RebuildFulltextCatalog()
    {
      Database database = DatabaseHelper.CreateDatabase();
      DbCommand dbCommand = database.GetSqlStringCommand(@"ALTER FULLTEXT CATALOG [Content] REBUILD");

      // ALTER FULLTEXT CATALOG is not an INSERT, UPDATE or DELETE, so ExecuteNonQuery returns -1,
      // which converts to true whenever no exception is thrown.
      return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
    }

    internal static void ResetSearchTable()
    {
      Database database = DatabaseHelper.CreateDatabase();
      // Removes every row of the Search table.
      DbCommand dbCommand = database.GetSqlStringCommand(@"DELETE FROM Search");
      database.ExecuteNonQuery(dbCommand);
    }

    /// <summary>
    /// Recomputes SearchText for every content row, deleted rows included, from its title, summary,
    /// body, tags and attributes.
    /// </summary>
    internal static void ResetSearchText()
    {
      Database database = DatabaseHelper.CreateDatabase();
      DbCommand dbCommand = database.GetSqlStringCommand(@"
SELECT ID, Title, Summary, Body, Tags, Attributes
FROM Content");

      // One update command is prepared with typed parameters, and its values are replaced for each
      // row read.
      DbCommand updateCommand = database.GetSqlStringCommand(@"
UPDATE Content 
SET SearchText = @SearchText
WHERE ID = @ID");

      database.AddInParameter(updateCommand, "SearchText", DbType.String);
      database.AddInParameter(updateCommand, "ID", DbType.Int32);

      using (IDataReader dr = database.ExecuteReader(dbCommand))
      {
        Content content = null;
        string searchText = null;

        while (dr.Read())
        {
          // Only the fields read here are filled; the object is always an Article whatever the
          // stored type, and it is passed to ContentManager.GetSearchText.
          content = new Article();
          content.ID = dr.GetInt32(0);
          content.Title = dr.GetString(1);
          content.Summary = dr.IsDBNull(2) ? null : dr.GetString(2);
          content.Body = dr.IsDBNull(3) ? null : dr.GetString(3);
          if (!dr.IsDBNull(4))
          {
            List<string> tags = new List<string>();
            // Tags are split on ", ", the separator RebuildTags writes, dropping empty entries.
            tags.AddRange(dr.GetString(4).Split(new string[] { ", " }, StringSplitOptions.RemoveEmptyEntries));
            content.Tags = tags;
          }
          content.Attributes = dr.IsDBNull(5) ? new AttributeDictionary() : AttributeDictionary.FromXml(dr.GetString(5));

          searchText = ContentManager.GetSearchText(content);

          database.SetParameterValue(updateCommand, "SearchText", searchText);
          database.SetParameterValue(updateCommand, "ID", content.ID);

          database.ExecuteNonQuery(updateCommand);
        }
      }
    }

    /*
     * Helper Methods
     */

    internal static void Fill(IDataReader dr, ref Content content)
    {
      // Reads at most one row; a second matching row is ignored.
      if (dr.Read())
      {
        // Column 2 picks the subclass; unknown type values fall back to Article. Every column
        // index below follows the select lists used in this class.
        ContentType type = (ContentType)dr.GetByte(2);

        switch (type)
        {
          case ContentType.Article:
            content = new Article();
            break;
          case ContentType.Blog:
            content = new Blog();
            break;
          case ContentType.Post:
            content = new Post();
            break;
          case ContentType.Comment:
            content = new Comment();
            break;
          case ContentType.File:
            content = new File();
            break;
          case ContentType.Profile:
            content = new Profile();
            break;
          case ContentType.FeedPackage:
            content = new FeedPackage();
            break;
          default:
            content = new Article();
            break;
        }

        content.ID = dr.GetInt32(0);
        content.ParentID = (!dr.IsDBNull(1)) ? (int?)dr.GetInt32(1) : (int?)null;
        // Slug, Title, the creator and modifier names, and the timestamps are read without null
        // checks, so those columns must be non-null.
        content.Slug = dr.GetString(3);
        content.Title = dr.GetString(4);
        content.Summary = dr.IsDBNull(5) ? null : dr.GetString(5);
        content.Body = dr.IsDBNull(6) ? null : dr.GetString(6);

        if (!dr.IsDBNull(7))
        {
          List<string> tags = new List<string>();
          tags.AddRange(dr.GetString(7).Split(new string[] { ", " }, StringSplitOptions.RemoveEmptyEntries));
          content.Tags = tags;
        }

        // The subclass checks use the Type of the new instance, not column 2, to decide which
        // type-specific columns to read.
        if (content.Type == ContentType.File)
        {
          ((File)content).MimeType = dr.GetString(8);
          ((File)content).Size = dr.GetInt32(9);
        }

        // Rating, Views, SortIndex and AllowedChildren are also read without null checks; Rating
        // arrives as decimal and is converted to double.
        content.Rating = Convert.ToDouble(dr.GetDecimal(10));
        content.Views = dr.GetInt32(11);
        content.SortIndex = dr.GetInt16(12);
        content.AllowedChildren = (ContentType)dr.GetByte(13);
        content.Template = dr.IsDBNull(14) ? null : dr.GetString(14);

        if (!dr.IsDBNull(15))
        {
          List<string> allowedTemplates = new List<string>();
          allowedTemplates.AddRange(dr.GetString(15).Split(new string[] { ", " }, StringSplitOptions.RemoveEmptyEntries));
          content.AllowedTemplates = allowedTemplates;
        }

        content.Created = dr.GetDateTime(16);
        content.CreatedBy = dr.GetInt32(17);
        content.CreatedName = dr.GetString(18);

        content.Modified = dr.GetDateTime(19);
        content.ModifiedBy = dr.GetInt32(20);
        content.ModifiedName = dr.GetString(21);

        if (content.Type == ContentType.Comment)
        {
          ((Comment)content).ExternalName = dr.IsDBNull(22) ? null : dr.GetString(22);
          ((Comment)content).ExternalEmail = dr.IsDBNull(23) ? null : dr.GetString(23);
          ((Comment)content).ExternalUrl = dr.IsDBNull(24) ? null : dr.GetString(24);
        }

        content.Visible = dr.GetBoolean(25);
        content.VisibleFrom = (!dr.IsDBNull(26)) ? (DateTime?)dr.GetDateTime(26) : (DateTime?)null;
        content.VisibleTo = (!dr.IsDBNull(27)) ? (DateTime?)dr.GetDateTime(27) : (DateTime?)null;
        content.Deleted = dr.GetBoolean(28);
        // Version is taken as a raw byte array; Update later sends it back for its concurrency
        // check.
        content.Version = (byte[])dr.GetValue(29);
        content.ChangeDescription = dr.IsDBNull(30) ? null : dr.GetString(30);
        // A NULL Attributes column yields an empty dictionary, so Attributes is never null after
        // Fill.
        content.Attributes = dr.IsDBNull(31) ? new AttributeDictionary() : AttributeDictionary.FromXml(dr.GetString(31));

        if (content.Type == ContentType.FeedPackage)
        {
          ((FeedPackage)content).IsShared = dr.GetBoolean(32);
        }

        content.Likes = dr.GetInt32(33);
        // This is either the user's stored UserAccess mask or the constant full mask cast in
        // administrator queries.
        content.AccessMask = (AccessMask)dr.GetByte(34);
        // Never NULL, because the select lists wrap the comment count in ISNULL.
        content.CommentCount = dr.GetInt32(35);
      }
    }

    /// <summary>
    /// Same mapping as the single-row overload, repeated for every row and appended to the list;
    /// existing entries are kept and an empty reader adds nothing.
    /// </summary>
    internal static void Fill(IDataReader dr, IList<Content> list)
    {
      Content content = null;

      // A new instance is created on every iteration, so each list entry is a separate object.
      while (dr.Read())
      {
        ContentType type = (ContentType)dr.GetByte(2);

        switch (type)
        {
          case ContentType.Article:
            content = new Article();
            break;
          case ContentType.Blog:
            content = new Blog();
            break;
          case ContentType.Post:
            content = new Post();
            break;
          case ContentType.Comment:
            content = new Comment();
            break;
          case ContentType.File:
            content = new File();
            break;
          case ContentType.Profile:
            content = new Profile();
            break;
          case ContentType.FeedPackage:
            content = new FeedPackage();
            break;
          default:
            content = new Article();
            break;
        }

        content.ID = dr.GetInt32(0);
        content.ParentID = (!dr.IsDBNull(1)) ? (int?)dr.GetInt32(1) : (int?)null;
        content.Slug = dr.GetString(3);
        content.Title = dr.GetString(4);
        content.Summary = dr.IsDBNull(5) ? null : dr.GetString(5);
        content.Body = dr.IsDBNull(6) ? null : dr.GetString(6);

        if (!dr.IsDBNull(7))
        {
          List<string> tags = new List<string>();
          tags.AddRange(dr.GetString(7).Split(new string[] { ", " }, StringSplitOptions.RemoveEmptyEntries));
          content.Tags = tags;
        }

        if (content.Type == ContentType.File)
        {
          ((File)content).MimeType = dr.GetString(8);
          ((File)content).Size = dr.GetInt32(9);
        }

        content.Rating = Convert.ToDouble(dr.GetDecimal(10));
        content.Views = dr.GetInt32(11);
        content.SortIndex = dr.GetInt16(12);
        content.AllowedChildren = (ContentType)dr.GetByte(13);
        content.Template = dr.IsDBNull(14) ? null : dr.GetString(14);

        if (!dr.IsDBNull(15))
        {
          List<string> allowedTemplates = new List<string>();
          allowedTemplates.AddRange(dr.GetString(15).Split(new string[] { ", " }, StringSplitOptions.RemoveEmptyEntries));
          content.AllowedTemplates = allowedTemplates;
        }

        content.Created = dr.GetDateTime(16);
        content.CreatedBy = dr.GetInt32(17);
        content.CreatedName = dr.GetString(18);
        
        content.Modified = dr.GetDateTime(19);
        content.ModifiedBy = dr.GetInt32(20);
        content.ModifiedName = dr.GetString(21);

        if (content.Type == ContentType.Comment)
        {
          ((Comment)content).ExternalName = dr.IsDBNull(22) ? null : dr.GetString(22);
          ((Comment)content).ExternalEmail = dr.IsDBNull(23) ? null : dr.GetString(23);
          ((Comment)content).ExternalUrl = dr.IsDBNull(24) ? null : dr.GetString(24);
        }

        content.Visible = dr.GetBoolean(25);
        content.VisibleFrom = (!dr.IsDBNull(26)) ? (DateTime?)dr.GetDateTime(26) : (DateTime?)null;
        content.VisibleTo = (!dr.IsDBNull(27)) ? (DateTime?)dr.GetDateTime(27) : (DateTime?)null;
        content.Deleted = dr.GetBoolean(28);
        content.Version = (byte[])dr.GetValue(29);
        content.ChangeDescription = dr.IsDBNull(30) ? null : dr.GetString(30);
        content.Attributes = dr.IsDBNull(31) ? new AttributeDictionary() : AttributeDictionary.FromXml(dr.GetString(31));

        if (content.Type == ContentType.FeedPackage)
        {
          ((FeedPackage)content).IsShared = dr.GetBoolean(32);
        }

        content.Likes = dr.GetInt32(33);
        content.AccessMask = (AccessMask)dr.GetByte(34);
        content.CommentCount = dr.GetInt32(35);

        // Rows are added in the order the query returned them, which the tree queries rely on for
        // their ordering.
        list.Add(content);
      }
    }

    /*
     * Query Helpers
     */
    /// <summary>
    /// Gets the sortexpression needed to perform a query.
    /// </summary>
    private static string GetSortExpression(Query query)
    {
      // A full-text search always sorts by CONTAINSTABLE rank, ignoring SortItems; with no sort
      // items the order falls back to ID.
      if (query.Text != null) return "Rank DESC";
      if (query.SortItems.Count == 0) return "ID";

      // Items are joined with ", " in order; Popularity becomes the expression Views + Likes, and
      // other columns use the enum name as the column name. Popularity descending followed by a
      // column C ascending yields "Views + Likes DESC, C".
      StringBuilder sb = new StringBuilder();
      for (int i = 0; i < query.SortItems.Count; i++)
      {
        SortItem sortItem = query.SortItems[i];

        // Apply a seperator between columns
        if (i != 0) sb.Append(", ");

        // Apply Column sorting
        if (sortItem.Column == SortColumn.Popularity)
          sb.Append("Views + Likes");
        else
          sb.Append(sortItem.Column);

        // Apply Direction
        if (sortItem.Direction == SortDirection.Descending) sb.Append(" DESC");
      }

      return sb.ToString();
    }

    /// <summary>
    /// Gets the Where Clause for a content Query.
    /// </summary>
    private static string GetWhereClause(Query query)
    {
      // Builds the WHERE text with its keyword; conditions are joined by a newline and AND.
      string whereClause = null;

      List<string> conditions = new List<string>();

      // Is this query to search all or only the direct children
      if (query.ParentID != null && !query.Deep)
        conditions.Add("ParentID = @ParentID");

      // Determine which spaces to include
      string spaceCondition = GetSpaceCondition(query.Space);
      if (spaceCondition != null)
        conditions.Add(spaceCondition);

      // Determine Type Condition
      string typeCondition = GetTypeCondition(query.ContentType);
      if (typeCondition != null)
        conditions.Add(typeCondition);

      // Determine if include or exclude deleted items from query.
      if (query.SearchDeleted)
        conditions.Add("Deleted = 1");
      else
        conditions.Add("Deleted = 0");

      // Determine Tags   
      if (query.Tag != null || (query.Tags != null && query.Tags.Count == 1))
        conditions.Add("Tag.Name = @TagName");

      else if (query.Tags != null && query.Tags.Count > 1)
      {
        List<string> parameters = new List<string>();
        for (int i = 0; i < query.Tags.Count; i++)
          parameters.Add("@Tags_" + i);

        // For several tags, content matches if it carries any one of them.
        conditions.Add(@"EXISTS (
    SELECT Tag.Name
    FROM Tag WHERE Tag.ContentID = Content.ID
    AND Tag.Name IN (" + string.Join(", ", parameters.ToArray()) + @")
)");
      }

      // Determine Date Requirements
      if (query.FromDate != null && query.ToDate != null)
        conditions.Add("Created BETWEEN @FromDate AND @Todate");
      else if (query.FromDate != null)
        conditions.Add("Created >= @FromDate");
      else if (query.ToDate != null)
        conditions.Add("Created <= @ToDate");


      // Administrators, and queries with IncludeHidden set, skip the visibility test; the
      // Substring strips its leading " AND".
      if (!UserManager.CurrentUser.IsAdmin && !query.IncludeHidden)
      {
        conditions.Add(AND_VISIBILITY_CHECK.Substring(4));
      }

      // A Deleted condition is always added above, so the list is never empty and the result is
      // never null.
      if (conditions.Count > 0)
      {
        whereClause = "WHERE " + string.Join(@"
AND ", conditions.ToArray());
      }

      return whereClause;
    }

    /// <summary>
    /// Treats ContentType as flags: each named member except None and All whose bits are all
    /// contained in type is included by numeric value.
    /// </summary>
    internal static string GetTypeCondition(ContentType type)
    {
      List<string> conditions = new List<string>();

      // ContentType.All produces no condition and the method returns null, meaning no type filter.
      if (type != ContentType.All)
      {
        string[] types = Enum.GetNames(typeof(ContentType));

        foreach (string name in types)
        {
          ContentType value = (ContentType)Enum.Parse(typeof(ContentType), name);

          switch (value)
          {
            case ContentType.None:
              continue;
            case ContentType.All:
              continue;
          }

          if ((type & value) == value)
          {
            // ToString("d") gives the member's numeric value, so the SQL compares numbers, not
            // names.
            conditions.Add(value.ToString("d"));
          }
        }
      }

      if (conditions.Count == 1)
      {
        // One match yields "Type = n"; several yield "Type IN (n1, n2, ...)"; none yields null.
        return "Type = " + conditions[0];
      }
      else if (conditions.Count > 1)
      {
        return "Type IN (" + string.Join(", ", conditions.ToArray()) + ")";
      }

      return null;
    }

    /// <summary>
    /// Same flag expansion for Space, skipping only All; one match yields "Space = n", several
    /// yield "Space IN (...)", and Space.All or no match yields null.
    /// </summary>
    internal static string GetSpaceCondition(Space space)
    {
      List<string> conditions = new List<string>();

      if (space != Space.All)
      {
        string[] types = Enum.GetNames(typeof(Space));

        foreach (string name in types)
        {
          Space value = (Space)Enum.Parse(typeof(Space), name);

          if (value != Space.All)
          {
            if ((space & value) == value)
            {
              conditions.Add(value.ToString("d"));
            }
          }
        }
      }

      if (conditions.Count == 1)
      {
        return "Space = " + conditions[0];
      }
      else if (conditions.Count > 1)
      {
        return "Space IN (" + string.Join(", ", conditions.ToArray()) + ")";
      }

      return null;
    }

  }
}
