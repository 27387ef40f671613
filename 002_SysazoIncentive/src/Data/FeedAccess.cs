/*
 * Reads and writes feed records and their links to package content items in SQL Server, using
 * Enterprise Library commands built from inline SQL. Every method opens its own Database through
 * DatabaseHelper and runs one command, so no state is kept between calls. Reads go through Fill,
 * which maps columns by their position, so each SELECT must list columns in the order of the
 * Column enum. The paged readers fetch the first (pageIndex + 1) * pageSize rows, skip those
 * before the page, and can append a COUNT query whose second result set supplies the total item
 * count.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Extensions;
using Sysazo.Incentive.Helpers;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;

namespace Sysazo.Incentive.Data
{
	/// <summary>
	/// Static data access for Feed rows and for the FeedPackageFeed link table, which joins a feed
	/// to a content item and stores a per-link filter string.
	/// </summary>
	internal class FeedAccess
	{
		/// <summary>
		/// Ordinals of the columns Fill reads; the order must match every SELECT list passed to
		/// Fill, and Filter (13) is only present in the GetByPackage query.
		/// </summary>
		private enum Column
		{
			ID, RawXml, FeedUrl, SiteUrl, Title, Description, Enabled, Created, CreatedBy, CreatedName, Modified, ModifiedBy, ModifiedName, Filter
		}

		/// <summary>
		/// The same thirteen feed columns, in the same order as the first thirteen Column members;
		/// the queries below spell the list out inline.
		/// </summary>
		private const string SelectColumns = @"Feed.ID, Feed.RawXml, Feed.FeedUrl, Feed.SiteUrl, Feed.Title, Feed.Description, Feed.Enabled, Feed.Created, Feed.CreatedBy, Feed.CreatedName, Feed.Modified, Feed.ModifiedBy, Feed.ModifiedName";

		/// <summary>
		/// Reads every remaining row of the current result set into a new Feed appended to list;
		/// extra trailing columns such as RowNumber are ignored because columns are read by
		/// ordinal.
		/// </summary>
		protected static void Fill(IDataReader dr, IList<Feed> list, bool withFilter)
		{
			Feed feed = null;
			while(dr.Read())
			{
				feed = new Feed();
				feed.ID = dr.GetInt32((int)Column.ID);
				feed.RawXml = dr.GetString((int)Column.RawXml);
				feed.FeedUrl = dr.GetString((int)Column.FeedUrl);
				// SiteUrl and Description may be NULL and map to null; the other string columns
				// are read without a NULL check, so a NULL there makes GetString throw.
				feed.SiteUrl = (dr.IsDBNull((int)Column.SiteUrl)) ? null : dr.GetString((int)Column.SiteUrl);
				feed.Title = dr.GetString((int)Column.Title);
				feed.Description = (dr.IsDBNull((int)Column.Description)) ? null : dr.GetString((int)Column.Description);
				feed.Enabled = dr.GetBoolean((int)Column.Enabled);
				feed.Created = dr.GetDateTime((int)Column.Created);
				feed.CreatedBy = dr.GetInt32((int)Column.CreatedBy);
				feed.CreatedName = dr.GetString((int)Column.CreatedName);
				feed.Modified = dr.GetDateTime((int)Column.Modified);
				feed.ModifiedBy = dr.GetInt32((int)Column.ModifiedBy);
				feed.ModifiedName = dr.GetString((int)Column.ModifiedName);
				// Only set when the query selects Filter as the fourteenth column, as GetByPackage
				// does; elsewhere Filter keeps its default.
				if (withFilter)
					feed.Filter = dr.GetString((int)Column.Filter);
				list.Add(feed);
			}
		}

		/// <summary>
		/// Shorthand for the common case of a query without the Filter column.
		/// </summary>
		private static void Fill(IDataReader dr, IList<Feed> list)
		{
			Fill(dr, list, false);
		}

		/// <summary>
		/// Links a feed to a content item by inserting one FeedPackageFeed row that carries the
		/// given filter.
		/// </summary>
		internal static void AddToPackage(int contentID, int feedID, string filter)
		{
			Database database = DatabaseHelper.CreateDatabase();

			DbCommand dbCommand = database.GetSqlStringCommand(@"
INSERT INTO dbo.FeedPackageFeed (
  ContentID, FeedID, Filter
)
VALUES (
  @ContentID, @FeedID, @Filter
);

SELECT CONVERT(int, SCOPE_IDENTITY())");

			database.AddInParameter(dbCommand, "@ContentID", DbType.Int32, contentID);
			database.AddInParameter(dbCommand, "@FeedID", DbType.Int32, feedID);
			database.AddInParameter(dbCommand, "@Filter", DbType.String, filter);

			database.ExecuteNonQuery(dbCommand);
		}

		/// <summary>
		/// Looks up one feed by primary key and returns null when no row matches.
		/// </summary>
		internal static Feed Get(int id)
		{
			IList<Feed> list = new List<Feed>();

			Database database = DatabaseHelper.CreateDatabase();

			DbCommand dbCommand = database.GetSqlStringCommand(@"
SELECT Feed.ID, Feed.RawXml, Feed.FeedUrl, Feed.SiteUrl, Feed.Title, Feed.Description, Feed.Enabled, Feed.Created, Feed.CreatedBy, Feed.CreatedName, Feed.Modified, Feed.ModifiedBy, Feed.ModifiedName
FROM dbo.Feed
WHERE ID = @ID");

			database.AddInParameter(dbCommand, "ID", DbType.Int32, id);

			using (IDataReader reader = database.ExecuteReader(dbCommand))
			{
				Fill(reader, list);
			}

			// An empty result gives null; otherwise the first row read is returned.
			return (list.Count == 0) ? null : list[0];
		}

		/// <summary>
		/// Finds the feed owning the given feed item by joining FeedItem on FeedID; TOP 1 limits
		/// the result to one row, and null is returned when the item does not exist.
		/// </summary>
		internal static Feed GetByFeedItem(int ID)
		{
			IList<Feed> list = new List<Feed>();

			Database database = DatabaseHelper.CreateDatabase();

			DbCommand dbCommand = database.GetSqlStringCommand(@"
SELECT TOP 1 Feed.ID, Feed.RawXml, Feed.FeedUrl, Feed.SiteUrl, Feed.Title, Feed.Description, Feed.Enabled, Feed.Created, Feed.CreatedBy, Feed.CreatedName, Feed.Modified, Feed.ModifiedBy, Feed.ModifiedName
FROM dbo.Feed
INNER JOIN dbo.FeedItem ON FeedItem.FeedID = Feed.ID
WHERE FeedItem.ID = @ID");

			database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);

			using (IDataReader reader = database.ExecuteReader(dbCommand))
			{
				Fill(reader, list);
			}

			return (list.Count == 0) ? null : list[0];
		}

		/// <summary>
		/// Finds a feed by exact FeedUrl match; when several rows share the URL, the first one the
		/// server returns is used.
		/// </summary>
		internal static Feed GetByLink(string link)
		{
			IList<Feed> list = new List<Feed>();

			Database database = DatabaseHelper.CreateDatabase();

			DbCommand dbCommand = database.GetSqlStringCommand(@"
SELECT Feed.ID, Feed.RawXml, Feed.FeedUrl, Feed.SiteUrl, Feed.Title, Feed.Description, Feed.Enabled, Feed.Created, Feed.CreatedBy, Feed.CreatedName, Feed.Modified, Feed.ModifiedBy, Feed.ModifiedName
FROM dbo.Feed
WHERE FeedUrl = @FeedUrl");

			database.AddInParameter(dbCommand, "FeedUrl", DbType.String, link);

			using (IDataReader reader = database.ExecuteReader(dbCommand))
			{
				Fill(reader, list);
			}

			return (list.Count == 0) ? null : list[0];
		}

		/// <summary>
		/// Pages through the feeds linked to one content item, ordered by title, and includes each
		/// link's Filter value in the returned feeds.
		/// </summary>
		internal static PagedList<Feed> GetByPackage(int contentID, int pageIndex, int pageSize, ref int totalItemCount)
		{
			// Example: pageIndex 2 and pageSize 10 give start 20 and TOP 30, and the outer filter
			// RowNumber > 20 keeps rows 21 to 30.
			int start = pageIndex * pageSize;
			// A pageSize of 0 or less omits TOP, so with start at 0 every linked feed is returned.
			string top = (pageSize > 0) ? " TOP " + (start + pageSize) : string.Empty;
			string orderBy = "Title";

			IList<Feed> list = new List<Feed>();

			Database database = DatabaseHelper.CreateDatabase();

			DbCommand dbCommand = database.GetSqlStringCommand(@"
WITH Rows AS (
  SELECT{0} Feed.ID, Feed.RawXml, Feed.FeedUrl, Feed.SiteUrl, Feed.Title, Feed.Description, Feed.Enabled, Feed.Created, Feed.CreatedBy, Feed.CreatedName, Feed.Modified, Feed.ModifiedBy, Feed.ModifiedName, Filter, ROW_NUMBER() OVER (ORDER BY {1}) RowNumber 
  FROM dbo.Feed
  JOIN dbo.FeedPackageFeed ON Feed.ID = FeedPackageFeed.FeedID
  WHERE ContentID = @ContentID
)
SELECT *
FROM Rows
WHERE RowNumber > @Start");

			// Fills {0} with the TOP clause (or nothing) and {1} with the ORDER BY used for
			// ROW_NUMBER.
			dbCommand.CommandText = String.Format(dbCommand.CommandText, top, orderBy);

			// Get total count?
			if (totalItemCount == 0)
			{
				// Appended as a second statement only when the caller passes 0, so a known total
				// from an earlier page is reused and the count is not rerun.
				dbCommand.CommandText += @";
                
SELECT COUNT(*)
FROM dbo.Feed
JOIN dbo.FeedPackageFeed ON Feed.ID = FeedPackageFeed.FeedID
WHERE ContentID = @ContentID";
			}

			database.AddInParameter(dbCommand, "ContentID", DbType.Int32, contentID);
			database.AddInParameter(dbCommand, "Start", DbType.Int32, start);

			using (IDataReader reader = database.ExecuteReader(dbCommand))
			{
				// true makes Fill read the Filter column that this query adds after ModifiedName.
				Fill(reader, list, true);

				// The count result set exists only when it was appended above; without it
				// NextResult returns false and totalItemCount keeps the caller's value.
				if (reader.NextResult() && reader.Read())
					totalItemCount = reader.GetInt32(0);
			}

			// totalItemCount is written back through ref, so the caller can pass it in on later
			// pages to skip the count.
			return new PagedList<Feed>(list, pageIndex, pageSize, totalItemCount);
		}

		/// <summary>
		/// Pages through the content items linked to a feed, ordered by title, limited to
		/// non-deleted rows matching the Type condition and, for non-admin users, to items the
		/// current user may read.
		/// </summary>
		internal static PagedList<Content> GetFeedPackages(int feedID, int pageIndex, int pageSize, ref int count)
		{
			IList<Content> list = new List<Content>();

			Database database = DatabaseHelper.CreateDatabase();

			// Same paging as GetByPackage: for pageIndex 1 and pageSize 25, start is 25, TOP 50,
			// and rows 26 to 50 are kept.
			int start = pageIndex * pageSize;
			int max = start + pageSize;
			// Unlike the other paged readers this tests max rather than pageSize, so TOP is
			// dropped only when start + pageSize is 0 or less.
			string maximumRows = (max > 0) ? " TOP " + max : "";

			string orderBy = "Title ASC";
			// Placeholders {0} to {9} are filled by String.Format below; {7} and {8} are empty in
			// both branches, and {4} lands right after the JOIN in {3}, so it extends that join
			// condition.
			DbCommand dbCommand = database.GetSqlStringCommand(@"WITH PageIndex AS (
  SELECT{0} ROW_NUMBER() OVER (ORDER BY {1}) RowNumber, 
         ID, ParentID, Type, Slug, Title, Summary, Body, Tags, MimeType, Size, Rating, Views, SortIndex,
         AllowedChildren, Template, AllowedTemplates, Created, CreatedBy, CreatedName, Modified, ModifiedBy, ModifiedName, 
         ExternalName, ExternalEmail, ExternalUrl, Visible, VisibleFrom, VisibleTo, Deleted, Version, ChangeDescription, Attributes, Shared, Likes,  
         {2}AccessMask,
         ISNULL(Comments.Count, 0) AS CommentCount
  FROM dbo.Content
  INNER JOIN dbo.FeedPackageFeed ON FeedPackageFeed.ContentID = [Content].ID AND FeedID = @FeedID
  {3} {4}
  {6}
  {7}
  WHERE {8} 
  Deleted = 0 AND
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

			// Get total count?
			if (count == 0)
			{
				// This count text reuses the same placeholders, so it must be appended before
				// String.Format runs, or its braces would reach the server unformatted.
				dbCommand.CommandText += @"
SELECT COUNT(*) TotalRowCount
FROM dbo.Content
INNER JOIN dbo.FeedPackageFeed ON FeedPackageFeed.ContentID = [Content].ID AND FeedID = @FeedID
{3} {4}
{6}
{7}
WHERE {8} 
Deleted = 0 AND
{9}
{5};";
			}

			database.AddInParameter(dbCommand, "UserID", DbType.Int32, UserManager.CurrentUser.ID);
			database.AddInParameter(dbCommand, "StartRow", DbType.Int32, start);
			database.AddInParameter(dbCommand, "FeedID", DbType.Int32, feedID);

			// Admins get a constant AccessMask column and no UserAccess join; other users get the
			// join on their own ID, a bitwise check that their mask contains every Read bit, and a
			// clause that shows only items they last modified or that are visible now.
			if (UserManager.CurrentUser.IsAdmin)
			{
				// Insert skip access and admin functions.
				dbCommand.CommandText = String.Format(dbCommand.CommandText,
					maximumRows, orderBy,
					"CAST(31 AS TINYINT) AS ", // 2
					"", // 3
					"", // 4
					"", // 5
					"LEFT JOIN ChildCount AS Comments ON Comments.ContentID = Content.ID AND Comments.ChildType = 8",// 6
					"",
					"",
					"Type = 64"); // 9
			}
			else
			{
				// Insert user access...
				dbCommand.CommandText = String.Format(dbCommand.CommandText,
					maximumRows, orderBy,
					"", // 2
					"JOIN UserAccess ON UserAccess.ContentID = Content.ID AND UserAccess.UserID = @UserID", // 3
					" AND UserAccess.AccessMask & @AccessMask = @AccessMask", // 4
					" AND (ModifiedBy = @UserID OR (Visible = 1 AND (VisibleFrom IS NULL OR VisibleFrom <= GETUTCDATE()) AND (VisibleTo IS NULL OR VisibleTo >= GETUTCDATE())))", // 5
					"LEFT JOIN ChildCount AS Comments ON Comments.ContentID = Content.ID AND Comments.ChildType = 8", // 6
					"",
					"",
					"Type = 64"); // 9

				// Only the non-admin SQL refers to @AccessMask, so the parameter is added in this
				// branch alone.
				database.AddInParameter(dbCommand, "AccessMask", DbType.Byte, AccessMask.Read);
			}

			using (IDataReader reader = database.ExecuteReader(dbCommand))
			{
				// Content rows are mapped by ContentAccess.Fill, so the column order of the SELECT
				// above must match what that method reads.
				ContentAccess.Fill(reader, list);

				if (reader.NextResult() && reader.Read())
					count = reader.GetInt32(0);
			}

			// count is written back through ref, the same way GetByPackage handles totalItemCount.
			return new PagedList<Content>(list.Cast<Content>().ToList(), pageIndex, pageSize, count);
		}

		/// <summary>
		/// Pages through all feeds ordered by title, with the same TOP and RowNumber paging and
		/// optional count as GetByPackage, but without the Filter column.
		/// </summary>
		internal static PagedList<Feed> GetFeeds(int pageIndex, int pageSize, ref int totalItemCount)
		{
			int start = pageIndex * pageSize;
			string top = (pageSize > 0) ? " TOP " + (start + pageSize) : string.Empty;
			string orderBy = "Title ASC";

			IList<Feed> list = new List<Feed>();

			Database database = DatabaseHelper.CreateDatabase();

			// The CTE numbers rows by the same ORDER BY that TOP uses, so the skipped rows and the
			// page come from one consistent ordering.
			DbCommand dbCommand = database.GetSqlStringCommand(@"
WITH Rows AS (
  SELECT{0} Feed.ID, Feed.RawXml, Feed.FeedUrl, Feed.SiteUrl, Feed.Title, Feed.Description, Feed.Enabled, Feed.Created, Feed.CreatedBy, Feed.CreatedName, Feed.Modified, Feed.ModifiedBy, Feed.ModifiedName, ROW_NUMBER() OVER (ORDER BY {1}) RowNumber 
  FROM dbo.Feed
)
SELECT *
FROM Rows
WHERE RowNumber > @Start");

			dbCommand.CommandText = String.Format(dbCommand.CommandText, top, orderBy);

			// Get total count?
			if (totalItemCount == 0)
			{
				dbCommand.CommandText += @";
                
SELECT COUNT(*)
FROM dbo.Feed";
			}

			database.AddInParameter(dbCommand, "Start", DbType.Int32, start);

			using (IDataReader reader = database.ExecuteReader(dbCommand))
			{
				Fill(reader, list);

				if (reader.NextResult() && reader.Read())
					totalItemCount = reader.GetInt32(0);
			}

			return new PagedList<Feed>(list, pageIndex, pageSize, totalItemCount);
		}

		/// <summary>
		/// Like GetFeeds, but keeps only feeds whose Title contains query; the COUNT uses the same
		/// LIKE so the total matches the filtered rows.
		/// </summary>
		internal static PagedList<Feed> GetFeeds(string query, int pageIndex, int pageSize, ref int totalItemCount)
		{
			int start = pageIndex * pageSize;
			string top = (pageSize > 0) ? " TOP " + (start + pageSize) : string.Empty;
			string orderBy = "Title ASC";

			IList<Feed> list = new List<Feed>();

			Database database = DatabaseHelper.CreateDatabase();

			DbCommand dbCommand = database.GetSqlStringCommand(@"
WITH Rows AS (
  SELECT{0} Feed.ID, Feed.RawXml, Feed.FeedUrl, Feed.SiteUrl, Feed.Title, Feed.Description, Feed.Enabled, Feed.Created, Feed.CreatedBy, Feed.CreatedName, Feed.Modified, Feed.ModifiedBy, Feed.ModifiedName, ROW_NUMBER() OVER (ORDER BY {1}) RowNumber 
  FROM dbo.Feed
  WHERE Feed.Title LIKE @Query
)
SELECT *
FROM Rows
WHERE RowNumber > @Start");

			dbCommand.CommandText = String.Format(dbCommand.CommandText, top, orderBy);

			// Get total count?
			if (totalItemCount == 0)
			{
				dbCommand.CommandText += @";
                
SELECT COUNT(*)
FROM dbo.Feed
WHERE Feed.Title LIKE @Query";
			}

			database.AddInParameter(dbCommand, "Start", DbType.Int32, start);
			// The query is wrapped as %query% to match anywhere in the title; any % or _ inside
			// query keep their LIKE wildcard meaning.
			database.AddInParameter(dbCommand, "Query", DbType.String, string.Format("%{0}%", query));

			using (IDataReader reader = database.ExecuteReader(dbCommand))
			{
				Fill(reader, list);

				if (reader.NextResult() && reader.Read())
					totalItemCount = reader.GetInt32(0);
			}

			return new PagedList<Feed>(list, pageIndex, pageSize, totalItemCount);
		}

		/// <summary>
		/// Returns the filter stored on one feed-to-content link.
		/// </summary>
		internal static string GetFilter(int contentID, int feedID)
		{
			// Stays empty when no link row exists, while a link whose Filter is NULL returns null,
			// so callers can tell the two apart.
			string filter = string.Empty;

			Database database = DatabaseHelper.CreateDatabase();

			DbCommand dbCommand = database.GetSqlStringCommand(@"
SELECT Filter
FROM dbo.FeedPackageFeed
WHERE ContentID = @ContentID
AND FeedID = @FeedID");

			database.AddInParameter(dbCommand, "ContentID", DbType.Int32, contentID);
			database.AddInParameter(dbCommand, "FeedID", DbType.Int32, feedID);

			using (IDataReader reader = database.ExecuteReader(dbCommand))
			{
				if (reader.Read())
				{
					// Only the first row is read; a ContentID and FeedID pair is expected to match
					// at most one link.
					filter = (reader.IsDBNull(0)) ? null : reader.GetString(0);
				}
			}

			return filter;
		}

		/// <summary>
		/// Inserts a new feed row and writes the generated identity back into feed.ID.
		/// </summary>
		internal static void Insert(Feed feed)
		{
			Database database = DatabaseHelper.CreateDatabase();

			DbCommand dbCommand = database.GetSqlStringCommand(@"
INSERT INTO dbo.Feed (
  RawXml, FeedUrl, SiteUrl, Title, Description, Enabled, Created, CreatedBy, CreatedName, Modified, ModifiedBy, ModifiedName
)
VALUES (
  @RawXml, @FeedUrl, @SiteUrl, @Title, @Description, @Enabled, @Created, @CreatedBy, @CreatedName, @Modified, @ModifiedBy, @ModifiedName
);

SELECT CONVERT(int, SCOPE_IDENTITY())");

			// A null or empty RawXml is sent as an empty string; Description is passed as it
			// stands and may be null.
			database.AddInParameter(dbCommand, "RawXml", DbType.Xml, (string.IsNullOrEmpty(feed.RawXml)) ? "" : feed.RawXml);
			// FeedUrl, SiteUrl and Title go through TrimLength(512) before being sent; FeedUrl and
			// Title are dereferenced directly, so they must not be null.
			database.AddInParameter(dbCommand, "FeedUrl", DbType.AnsiString, feed.FeedUrl.TrimLength(512));
			database.AddInParameter(dbCommand, "SiteUrl", DbType.AnsiString, (string.IsNullOrEmpty(feed.SiteUrl)) ? "" : feed.SiteUrl.TrimLength(512));
			database.AddInParameter(dbCommand, "Title", DbType.String, feed.Title.TrimLength(512));
			database.AddInParameter(dbCommand, "Description", DbType.String, feed.Description);
			database.AddInParameter(dbCommand, "Enabled", DbType.Boolean, feed.Enabled);
			database.AddInParameter(dbCommand, "Created", DbType.DateTime, feed.Created);
			database.AddInParameter(dbCommand, "CreatedBy", DbType.Int32, feed.CreatedBy);
			database.AddInParameter(dbCommand, "CreatedName", DbType.String, feed.CreatedName);
			database.AddInParameter(dbCommand, "Modified", DbType.DateTime, feed.Modified);
			database.AddInParameter(dbCommand, "ModifiedBy", DbType.Int32, feed.ModifiedBy);
			database.AddInParameter(dbCommand, "ModifiedName", DbType.String, feed.ModifiedName);

			// SCOPE_IDENTITY is converted to int in SQL, so ExecuteScalar returns a boxed int that
			// the cast unboxes.
			feed.ID = (int)database.ExecuteScalar(dbCommand);
		}

		/// <summary>
		/// Deletes one feed row by ID; the command does not touch its FeedPackageFeed links or feed
		/// items.
		/// </summary>
		internal static void Remove(int id)
		{
			Database database = DatabaseHelper.CreateDatabase();

			DbCommand dbCommand = database.GetSqlStringCommand(@"
DELETE FROM dbo.Feed
WHERE ID = @ID");

			database.AddInParameter(dbCommand, "ID", DbType.Int32, id);

			database.ExecuteNonQuery(dbCommand);
		}

		/// <summary>
		/// Removes the single link between one content item and one feed.
		/// </summary>
		internal static void RemoveFromPackage(int contentID, int feedID)
		{
			Database database = DatabaseHelper.CreateDatabase();

			DbCommand dbCommand = database.GetSqlStringCommand(@"
DELETE FROM dbo.FeedPackageFeed
WHERE ContentID = @ContentID
AND FeedID = @FeedID");

			database.AddInParameter(dbCommand, "ContentID", DbType.Int32, contentID);
			database.AddInParameter(dbCommand, "FeedID", DbType.Int32, feedID);

			database.ExecuteNonQuery(dbCommand);
		}

		/// <summary>
		/// Removes every feed link of one content item in one statement; nothing is deleted when it
		/// has none.
		/// </summary>
		internal static void RemoveFromPackage(int contentID)
		{
			Database database = DatabaseHelper.CreateDatabase();

			DbCommand dbCommand = database.GetSqlStringCommand(@"
DELETE FROM dbo.FeedPackageFeed
WHERE ContentID = @ContentID");

			database.AddInParameter(dbCommand, "ContentID", DbType.Int32, contentID);

			database.ExecuteNonQuery(dbCommand);
		}

		/// <summary>
		/// Full-text search over feeds and their items, returning a page of feeds numbered by ID; a
		/// null totalItemCount requests the count, and the result reaches the caller only through
		/// the returned PagedList because the argument is not passed by ref.
		/// </summary>
		internal static PagedList<Feed> Search(string query, int pageIndex, int pageSize, int? totalItemCount)
		{
			int start = pageIndex * pageSize;
			string top = (pageSize > 0) ? " TOP " + (start + pageSize) : string.Empty;

			IList<Feed> list = new List<Feed>();

			Database database = DatabaseHelper.CreateDatabase();

			// A feed matches when its own row or any of its items matches CONTAINSTABLE; UNION
			// removes duplicate IDs, so a feed with several matching items appears once before
			// paging.
			DbCommand dbCommand = database.GetSqlStringCommand(@"
WITH Rows AS (
      SELECT{0} ID, ROW_NUMBER() OVER (ORDER BY ID) RowNumber
      FROM (
          SELECT Feed.ID
          FROM dbo.Feed
          JOIN CONTAINSTABLE(dbo.Feed, *, @Query, LANGUAGE 0x0) Result ON dbo.Feed.ID = Result.[Key]
          UNION 
          SELECT DISTINCT FeedItem.FeedID
          FROM dbo.FeedItem 
          JOIN CONTAINSTABLE(dbo.FeedItem, *, @Query, LANGUAGE 0x0) Result ON dbo.FeedItem.ID = Result.[Key]
      ) Feeds
)
SELECT Feed.ID, Feed.RawXml, Feed.FeedUrl, Feed.SiteUrl, Feed.Title, Feed.Description, Feed.Enabled, Feed.Created, Feed.CreatedBy, Feed.CreatedName, Feed.Modified, Feed.ModifiedBy, Feed.ModifiedName
FROM dbo.Feed 
JOIN Rows ON Feed.ID = Rows.ID
WHERE RowNumber > @Start");

			dbCommand.CommandText = String.Format(dbCommand.CommandText, top);

			// Get total count?
			if (!totalItemCount.HasValue)
			{
				// Repeats the same UNION so the total counts distinct matching feeds and agrees
				// with the paged rows.
				dbCommand.CommandText += @";
                
SELECT COUNT(*)  
FROM (
  SELECT Feed.ID
  FROM dbo.Feed
  JOIN CONTAINSTABLE(dbo.Feed, *, @Query, LANGUAGE 0x0) Result ON dbo.Feed.ID = Result.[Key]
  UNION 
  SELECT DISTINCT FeedItem.FeedID
  FROM dbo.FeedItem 
  JOIN CONTAINSTABLE(dbo.FeedItem, *, @Query, LANGUAGE 0x0) Result ON dbo.FeedItem.ID = Result.[Key]
) Feeds";
			}

			// The raw query is converted by FullTextSearch with TrimPrefixAll, and its NormalForm
			// is what both CONTAINSTABLE calls receive as @Query.
			var fts = new FullTextSearch(query, FullTextSearchOptions.TrimPrefixAll);
			database.AddInParameter(dbCommand, "Query", DbType.String, fts.NormalForm);
			database.AddInParameter(dbCommand, "Start", DbType.Int32, start);

			using (IDataReader reader = database.ExecuteReader(dbCommand))
			{
				Fill(reader, list);

				if (reader.NextResult() && reader.Read())
					totalItemCount = reader.GetInt32(0);
			}

			// When no count was requested, the passed value is kept, and null falls back to 0.
			return new PagedList<Feed>(list, pageIndex, pageSize, totalItemCount ?? 0);
		}

		/// <summary>
		/// Overwrites the stored columns of the feed with the given ID; an ID that matches no row
		/// changes nothing and raises no error.
		/// </summary>
		internal static void Update(Feed feed)
		{
			Database database = DatabaseHelper.CreateDatabase();

			DbCommand dbCommand = database.GetSqlStringCommand(@"
UPDATE dbo.Feed SET
  RawXml = @RawXml, 
  FeedUrl = @FeedUrl, 
  SiteUrl = @SiteUrl, 
  Title = @Title, 
  Description = @Description, 
  Enabled = @Enabled,
  CreatedBy = @CreatedBy, 
  CreatedName = @CreatedName, 
  Modified = @Modified, 
  ModifiedBy = @ModifiedBy, 
  ModifiedName = @ModifiedName
WHERE ID = @ID
");

			database.AddInParameter(dbCommand, "ID", DbType.Int32, feed.ID);
			database.AddInParameter(dbCommand, "RawXml", DbType.Xml, feed.RawXml);
			database.AddInParameter(dbCommand, "FeedUrl", DbType.AnsiString, feed.FeedUrl.TrimLength(512));
			database.AddInParameter(dbCommand, "SiteUrl", DbType.AnsiString, feed.SiteUrl.TrimLength(512));
			database.AddInParameter(dbCommand, "Title", DbType.String, feed.Title.TrimLength(512));
			database.AddInParameter(dbCommand, "Description", DbType.String, feed.Description);
			database.AddInParameter(dbCommand, "Enabled", DbType.Boolean, feed.Enabled);
			// Created is bound but absent from the SET list, so the stored creation time keeps its
			// value.
			database.AddInParameter(dbCommand, "Created", DbType.DateTime, feed.Created);
			database.AddInParameter(dbCommand, "CreatedBy", DbType.Int32, feed.CreatedBy);
			database.AddInParameter(dbCommand, "CreatedName", DbType.String, feed.CreatedName);
			database.AddInParameter(dbCommand, "Modified", DbType.DateTime, feed.Modified);
			database.AddInParameter(dbCommand, "ModifiedBy", DbType.Int32, feed.ModifiedBy);
			database.AddInParameter(dbCommand, "ModifiedName", DbType.String, feed.ModifiedName);

			database.ExecuteNonQuery(dbCommand);
		}

		/// <summary>
		/// Replaces the filter string on an existing feed-to-content link; when no link row
		/// matches, no row is created.
		/// </summary>
		internal static void UpdateFilter(int contentID, int feedID, string filter)
		{
			Database database = DatabaseHelper.CreateDatabase();

			DbCommand dbCommand = database.GetSqlStringCommand(@"
UPDATE dbo.FeedPackageFeed SET
  Filter = @Filter
WHERE ContentID = @ContentID
AND FeedID = @FeedID");

			database.AddInParameter(dbCommand, "@ContentID", DbType.Int32, contentID);
			database.AddInParameter(dbCommand, "@FeedID", DbType.Int32, feedID);
			database.AddInParameter(dbCommand, "@Filter", DbType.String, filter);

			database.ExecuteNonQuery(dbCommand);
		}
	}
}
