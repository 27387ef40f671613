/*
 * Reads and writes rows of dbo.FeedItem and dbo.[Like] through Enterprise Library, building a
 * fresh Database and parameterised SQL command for each call. All readers share Fill, which maps
 * columns by ordinal into FeedItem objects. The paged methods number rows with ROW_NUMBER in a
 * CTE, skip earlier rows with @Start, and optionally append a COUNT query as a second result set.
 * GetByPackage also unions items from every feed of a package, applying per-feed and package-wide
 * full-text filters.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Text;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Extensions;
using Sysazo.Incentive.Helpers;
using Sysazo.Incentive.Model;
namespace Sysazo.Incentive.Data
{
	internal class FeedItemAccess
	{
		/// <summary>
		/// Ordinals used by Fill. They must follow the exact column order of every SELECT here;
		/// reordering either side maps values to the wrong properties.
		/// </summary>
		private enum Column
		{
			ID = 0,
			FeedID,
			RawXml,
			ItemUrl,
			Title,
			Summary,
			Body,
			Published,
			Updated,
			Likes
		}

		private const string SelectColumns = @"FeedItem.ID, FeedItem.FeedID, FeedItem.RawXml, FeedItem.ItemUrl, FeedItem.Title, FeedItem.Summary, FeedItem.Body, FeedItem.Published, FeedItem.Updated, FeedItem.Likes";

		/// <summary>
		/// Returns the item with this ID, or null when no row matches.
		/// </summary>
		internal static FeedItem Get(int id)
		{
			IList<FeedItem> list = new List<FeedItem>();

			Database db = DatabaseHelper.CreateDatabase();

			DbCommand cmd = db.GetSqlStringCommand(@"
SELECT FeedItem.ID, FeedItem.FeedID, FeedItem.RawXml, FeedItem.ItemUrl, FeedItem.Title, FeedItem.Summary, FeedItem.Body, FeedItem.Published, FeedItem.Updated, FeedItem.Likes
FROM dbo.FeedItem
WHERE ID = @ID");

			db.AddInParameter(cmd, "ID", DbType.Int32, id);

			using (IDataReader dr = db.ExecuteReader(cmd))
			{
				Fill(dr, list);
			}

			return list.Count > 0 ? list[0] : null;
		}

		/// <summary>
		/// Matches on both URL and feed, so the same URL in another feed is not found. Returns the
		/// first match or null.
		/// </summary>
		internal static FeedItem GetByLink(int feedID, string link)
		{
			IList<FeedItem> list = new List<FeedItem>();

			Database db = DatabaseHelper.CreateDatabase();

			DbCommand cmd = db.GetSqlStringCommand(@"
SELECT FeedItem.ID, FeedItem.FeedID, FeedItem.RawXml, FeedItem.ItemUrl, FeedItem.Title, FeedItem.Summary, FeedItem.Body, FeedItem.Published, FeedItem.Updated, FeedItem.Likes
FROM dbo.FeedItem
WHERE ItemUrl = @ItemUrl AND FeedID = @FeedID");

			db.AddInParameter(cmd, "FeedID", DbType.Int32, feedID);
			db.AddInParameter(cmd, "ItemUrl", DbType.String, link);

			using (IDataReader dr = db.ExecuteReader(cmd))
			{
				Fill(dr, list);
			}

			return list.Count > 0 ? list[0] : null;
		}

		/// <summary>
		/// Pages by fetching the first start+pageSize rows and keeping those past start. For
		/// example, pageIndex 2 and pageSize 10 give TOP 30 with RowNumber &gt; 20, which is rows
		/// 21 to 30. A pageSize of 0 drops TOP and makes start 0, returning every row.
		/// totalItemCount is an in/out cache: pass 0 to have it counted.
		/// </summary>
		internal static PagedList<FeedItem> GetByFeed(int feedID, int pageIndex, int pageSize, ref int totalItemCount)
		{
			int start = pageIndex * pageSize;

			string top = pageSize > 0 ? " TOP " + (start + pageSize) : string.Empty;

			string orderBy = @"Published DESC";

			IList<FeedItem> list = new List<FeedItem>();

			Database db = DatabaseHelper.CreateDatabase();

			DbCommand cmd = db.GetSqlStringCommand(@"
WITH Rows AS (
  SELECT{0} FeedItem.ID, FeedItem.FeedID, FeedItem.RawXml, FeedItem.ItemUrl, FeedItem.Title, FeedItem.Summary, FeedItem.Body, FeedItem.Published, FeedItem.Updated, FeedItem.Likes, ROW_NUMBER() OVER (ORDER BY {1}) RowNumber 
  FROM dbo.FeedItem
  WHERE FeedID = @FeedID
)
SELECT *
FROM Rows
WHERE RowNumber > @Start");

			cmd.CommandText = string.Format(cmd.CommandText, top, orderBy);

			// The count runs only when the caller has no total yet; a non-zero total is passed
			// through unchanged to the PagedList.
			if (totalItemCount == 0)
			{
				cmd.CommandText +=
@";
                
SELECT COUNT(*)
FROM dbo.FeedItem
WHERE FeedID = @FeedID";
			}

			db.AddInParameter(cmd, "FeedID", DbType.Int32, feedID);
			db.AddInParameter(cmd, "Start", DbType.Int32, start);

			using (IDataReader dr = db.ExecuteReader(cmd))
			{
				Fill(dr, list);

				// The second result set exists only when the count was appended. Otherwise
				// NextResult returns false and totalItemCount keeps the caller's value.
				if (dr.NextResult() && dr.Read())
					totalItemCount = dr.GetInt32(0);
			}

			return new PagedList<FeedItem>(list, pageIndex, pageSize, totalItemCount);
		}

		internal static PagedList<FeedItem> GetByPackage(int contentID, int pageIndex, int pageSize, ref int totalItemCount)
		{
			int start = pageIndex * pageSize;

			string top = pageSize > 0 ? " TOP " + (start + pageSize) : string.Empty;

			string orderBy = @"Published DESC";

			IList<FeedItem> list = new List<FeedItem>();

			Database db = DatabaseHelper.CreateDatabase();

			// Placeholder {2} receives the UNION of item IDs from each feed, and {3} an optional
			// package-wide full-text join.
			DbCommand cmd = db.GetSqlStringCommand(@"
WITH Rows AS (
  SELECT{0} FeedItem.ID, FeedItem.FeedID, FeedItem.RawXml, FeedItem.ItemUrl, FeedItem.Title, FeedItem.Summary, FeedItem.Body, FeedItem.Published, FeedItem.Updated, FeedItem.Likes, ROW_NUMBER() OVER (ORDER BY {1}) RowNumber 
  FROM (
    {2}
  ) FeedItems
  JOIN dbo.FeedItem ON FeedItems.ID = FeedItem.ID{3}
)
SELECT *
FROM Rows
WHERE RowNumber > @Start");

			// Appended before string.Format so the count query's {2} and {3} get the same subquery
			// and join as the row query.
			if (totalItemCount == 0)
			{
				cmd.CommandText +=
@";
                
SELECT COUNT(*)
FROM (
  {2}
) FeedItems
JOIN dbo.FeedItem ON FeedItems.ID = FeedItem.ID{3}";
			}


			// The cast assumes the content with this ID is a FeedPackage; any other content type
			// throws InvalidCastException.
			FeedPackage package = (FeedPackage)ContentAccess.Get(contentID);

			StringBuilder sqlBuilder = new StringBuilder();

			int childTotalItemCount = 0;

			// A page size of 0 makes FeedAccess return every feed of the package.
			var feeds = FeedAccess.GetByPackage(package.ID, 0, 0, ref childTotalItemCount);

			// With no feeds there would be no subquery to put in {2}, so an empty page with a
			// total of 0 is returned without querying.
			if (feeds.Count == 0)
				return new PagedList<FeedItem>(list, pageIndex, pageSize, 0);

			// Builds one SELECT per feed, joined by UNION, so an item ID appears once even if
			// several branches match it. Parameter names carry the loop index, such as FeedID0 and
			// FeedFilter0, so each branch binds its own values. The CONTAINSTABLE join is added
			// only for feeds with a filter. Both parameters are still added on each pass.
			for (int i = 0; i < feeds.Count; i++)
			{
				if (i != 0)
					sqlBuilder.Append("\r\n    UNION");

				sqlBuilder.AppendFormat(
@"
    SELECT FeedItem.ID
    FROM dbo.FeedItem
    JOIN dbo.FeedPackageFeed ON FeedItem.FeedID = FeedPackageFeed.FeedID{0}
    WHERE FeedPackageFeed.ContentID = @ContentID
    AND FeedPackageFeed.FeedID = @FeedID" + i,
			string.IsNullOrEmpty(feeds[i].Filter) ? "" : @"
    JOIN CONTAINSTABLE(dbo.FeedItem, *, @FeedFilter" + i + ", LANGUAGE 0x0) Result ON FeedItem.ID = Result.[Key]");

				FullTextSearch feedFts = new FullTextSearch(feeds[i].Filter, FullTextSearchOptions.TrimPrefixAll);

				db.AddInParameter(cmd, "FeedFilter" + i, DbType.String, feedFts.NormalForm);
				db.AddInParameter(cmd, "FeedID" + i, DbType.String, feeds[i].ID);
			}

			// A package filter narrows the combined items further by joining CONTAINSTABLE against
			// the unioned IDs. Without one, {3} becomes empty.
			if (string.IsNullOrEmpty(package.Filter))
			{
				cmd.CommandText = string.Format(cmd.CommandText,
					top,
					orderBy,
					sqlBuilder.ToString(),
					"");
			}
			else
			{
				cmd.CommandText = string.Format(cmd.CommandText,
					top,
					orderBy,
					sqlBuilder.ToString(),
@"
  JOIN CONTAINSTABLE(dbo.FeedItem, *, @PackageFilter, LANGUAGE 0x0) Result ON FeedItems.ID = Result.[Key]");

				FullTextSearch packageFts = new FullTextSearch(package.Filter, FullTextSearchOptions.TrimPrefixAll);

				db.AddInParameter(cmd, "PackageFilter", DbType.String, packageFts.NormalForm);
			}

			// @ContentID is shared by every UNION branch and restricts each to links of this
			// package.
			db.AddInParameter(cmd, "ContentID", DbType.Int32, contentID);
			db.AddInParameter(cmd, "Start", DbType.Int32, start);


			using (IDataReader dr = db.ExecuteReader(cmd))
			{
				Fill(dr, list);

				if (dr.NextResult() && dr.Read())
					totalItemCount = dr.GetInt32(0);
			}

			return new PagedList<FeedItem>(list, pageIndex, pageSize, totalItemCount);
		}

		/// <summary>
		/// Same paging and optional count as GetByFeed, but across all feed items.
		/// </summary>
		internal static PagedList<FeedItem> GetList(int pageIndex, int pageSize, ref int totalItemCount)
		{
			int start = pageIndex * pageSize;

			string top = pageSize > 0 ? " TOP " + (start + pageSize) : string.Empty;

			string orderBy = @"Published DESC";

			IList<FeedItem> list = new List<FeedItem>();

			Database db = DatabaseHelper.CreateDatabase();

			DbCommand cmd = db.GetSqlStringCommand(@"
WITH Rows AS (
  SELECT{0} FeedItem.ID, FeedItem.FeedID, FeedItem.RawXml, FeedItem.ItemUrl, FeedItem.Title, FeedItem.Summary, FeedItem.Body, FeedItem.Published, FeedItem.Updated, FeedItem.Likes, ROW_NUMBER() OVER (ORDER BY {1}) RowNumber 
  FROM dbo.FeedItem
)
SELECT *
FROM Rows
WHERE RowNumber > @Start");

			cmd.CommandText = string.Format(cmd.CommandText, top, orderBy);

			if (totalItemCount == 0)
			{
				cmd.CommandText +=
@";
                
SELECT COUNT(*)
FROM dbo.FeedItem";
			}

			db.AddInParameter(cmd, "Start", DbType.Int32, start);

			using (IDataReader dr = db.ExecuteReader(cmd))
			{
				Fill(dr, list);

				if (dr.NextResult() && dr.Read())
					totalItemCount = dr.GetInt32(0);
			}

			return new PagedList<FeedItem>(list, pageIndex, pageSize, totalItemCount);
		}

		/// <summary>
		/// Counts the items of one feed; despite the parameter name, ID is a feed ID.
		/// </summary>
		internal static int GetCount(int ID)
		{
			Database db = DatabaseHelper.CreateDatabase();

			DbCommand cmd = db.GetSqlStringCommand(@"
SELECT COUNT(*)
FROM dbo.FeedItem
WHERE FeedID = @FeedID");

			db.AddInParameter(cmd, "FeedID", DbType.Int32, ID);

			return (int)db.ExecuteScalar(cmd);
		}

		/// <summary>
		/// Inserts the item and writes the new identity back to feedItem.ID. Likes is not inserted.
		/// ItemUrl and Title are passed through TrimLength(512) before binding.
		/// </summary>
		internal static void Insert(FeedItem feedItem)
		{
			Database db = DatabaseHelper.CreateDatabase();

			DbCommand cmd = db.GetSqlStringCommand(@"
INSERT INTO dbo.FeedItem (
  FeedID, RawXml, ItemUrl, Title, Summary, Body, Published, Updated
)
VALUES (
  @FeedID, @RawXml, @ItemUrl, @Title, @Summary, @Body, @Published, @Updated
);

SELECT CONVERT(int, SCOPE_IDENTITY())");

			db.AddInParameter(cmd, "@FeedID", DbType.Int32, feedItem.FeedID);
			db.AddInParameter(cmd, "@RawXml", DbType.Xml, feedItem.RawXml);
			db.AddInParameter(cmd, "@ItemUrl", DbType.AnsiString, feedItem.ItemUrl.TrimLength(512));
			db.AddInParameter(cmd, "@Title", DbType.String, feedItem.Title.TrimLength(512));
			db.AddInParameter(cmd, "@Summary", DbType.String, feedItem.Summary);
			db.AddInParameter(cmd, "@Body", DbType.String, feedItem.Body);
			db.AddInParameter(cmd, "@Published", DbType.DateTime, feedItem.Published);
			db.AddInParameter(cmd, "@Updated", DbType.DateTime, feedItem.Updated);

			feedItem.ID = (int)db.ExecuteScalar(cmd);
		}

		internal static void Remove(int id)
		{
			Database db = DatabaseHelper.CreateDatabase();

			DbCommand cmd = db.GetSqlStringCommand(@"
DELETE FROM dbo.FeedItem
WHERE ID = @ID");

			db.AddInParameter(cmd, "ID", DbType.Int32, id);

			db.ExecuteNonQuery(cmd);
		}

		internal static void RemoveAllItems(int feedID)
		{
			Database db = DatabaseHelper.CreateDatabase();

			DbCommand cmd = db.GetSqlStringCommand(@"
DELETE FROM dbo.FeedItem
WHERE FeedID = @FeedID");

			db.AddInParameter(cmd, "FeedID", DbType.Int32, feedID);

			db.ExecuteNonQuery(cmd);
		}

		/// <summary>
		/// Overwrites every column except Likes, which only SetLike changes.
		/// </summary>
		internal static void Update(FeedItem feedItem)
		{
			Database db = DatabaseHelper.CreateDatabase();

			DbCommand cmd = db.GetSqlStringCommand(@"
UPDATE dbo.FeedItem SET
  FeedID = @FeedID, 
  RawXml = @RawXml, 
  ItemUrl = @ItemUrl, 
  Title = @Title, 
  Summary = @Summary, 
  Body = @Body, 
  Published = @Published, 
  Updated = @Updated
WHERE ID = @ID
");

			db.AddInParameter(cmd, "@ID", DbType.Int32, feedItem.ID);
			db.AddInParameter(cmd, "@FeedID", DbType.Int32, feedItem.FeedID);
			db.AddInParameter(cmd, "@RawXml", DbType.Xml, feedItem.RawXml);
			db.AddInParameter(cmd, "@ItemUrl", DbType.AnsiString, feedItem.ItemUrl.TrimLength(512));
			db.AddInParameter(cmd, "@Title", DbType.String, feedItem.Title.TrimLength(512));
			db.AddInParameter(cmd, "@Summary", DbType.String, feedItem.Summary);
			db.AddInParameter(cmd, "@Body", DbType.String, feedItem.Body);
			db.AddInParameter(cmd, "@Published", DbType.DateTime, feedItem.Published);
			db.AddInParameter(cmd, "@Updated", DbType.DateTime, feedItem.Updated);

			db.ExecuteNonQuery(cmd);
		}

		/// <summary>
		/// Returns the IDs of feed items this user has liked; rows with a null FeedItemID are
		/// excluded.
		/// </summary>
		internal static HashSet<int> GetLikes(int userID)
		{
			HashSet<int> idList = new HashSet<int>();

			Database db = DatabaseHelper.CreateDatabase();

			DbCommand cmd = db.GetSqlStringCommand(@"
SELECT FeedItemID 
FROM dbo.[Like] 
WHERE UserID = @UserID 
AND FeedItemID IS NOT NULL");

			db.AddInParameter(cmd, "UserID", DbType.Int32, userID);

			using (IDataReader dr = db.ExecuteReader(cmd))
			{
				while (dr.Read())
					idList.Add(dr.GetInt32(0));
			}

			return idList;
		}

		/// <summary>
		/// Adds or removes one user's like. The INSERT is guarded by IF NOT EXISTS so repeated
		/// likes add no duplicate row. The same batch then recounts the likes for the item and
		/// stores the count in FeedItem.Likes, keeping it in step with dbo.[Like].
		/// </summary>
		internal static void SetLike(int feedItemID, int userID, bool like)
		{
			Database db = DatabaseHelper.CreateDatabase();

			DbCommand cmd;

			if (like)
			{
				cmd = db.GetSqlStringCommand(@"
IF NOT EXISTS(SELECT * FROM dbo.[Like] WHERE UserID = @UserID AND FeedItemID = @FeedItemID)
  INSERT INTO dbo.[Like] (UserID, FeedItemID) VALUES (@UserID, @FeedItemID);
");
			}
			else
			{
				cmd = db.GetSqlStringCommand(@"
DELETE FROM dbo.[Like] 
WHERE UserID = @UserID 
AND FeedItemID = @FeedItemID;
");
			}

			cmd.CommandText +=
@"
DECLARE @Likes int;

SELECT @Likes = COUNT(*) 
FROM dbo.[Like]
WHERE FeedItemID = @FeedItemID;

UPDATE dbo.FeedItem
SET	Likes = @Likes
WHERE ID = @FeedItemID";

			db.AddInParameter(cmd, "UserID", DbType.Int32, userID);
			db.AddInParameter(cmd, "FeedItemID", DbType.Int32, feedItemID);

			db.ExecuteNonQuery(cmd);
		}

		/// <summary>
		/// Reads all rows of the current result set. Extra trailing columns, such as RowNumber from
		/// the paged queries, are ignored because reads go by ordinal. Only Summary, Body and
		/// Updated are checked for DBNull; the other columns are read directly.
		/// </summary>
		private static void Fill(IDataReader dr, IList<FeedItem> list)
		{
			FeedItem item = null;

			while (dr.Read())
			{
				item = new FeedItem();
				item.ID = dr.GetInt32((int)Column.ID);
				item.FeedID = dr.GetInt32((int)Column.FeedID);
				item.RawXml = dr.GetString((int)Column.RawXml);
				item.ItemUrl = dr.GetString((int)Column.ItemUrl);
				item.Title = dr.GetString((int)Column.Title);
				item.Summary = dr.IsDBNull((int)Column.Summary) ? null : dr.GetString((int)Column.Summary);
				item.Body = dr.IsDBNull((int)Column.Body) ? null : dr.GetString((int)Column.Body);
				item.Published = dr.GetDateTime((int)Column.Published);
				item.Updated = dr.IsDBNull((int)Column.Updated) ? null as DateTime? : dr.GetDateTime((int)Column.Updated);
				item.Likes = dr.GetInt32((int)Column.Likes);

				list.Add(item);
			}
		}
	}
}
