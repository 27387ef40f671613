/*
 * Reads and writes two tables, dbo.LinkBack and dbo.LinkBackQueue, mapping their rows to LinkBack
 * and LinkBackQueue objects. Each method creates its own Database via
 * DatabaseHelper.CreateDatabase and runs one parameterized command, so calls share no state and
 * can come in any order. Lookups hand the reader to the Fill overloads: the out overloads map the
 * current row by column position, and the list overloads loop over all rows calling them, so every
 * SELECT must keep the column order Fill expects. Inserts write the new identity back onto the
 * object, while removes and updates report whether any row was affected.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Sysazo.Incentive.Model;
using Sysazo.Incentive.Helpers;

namespace Sysazo.Incentive.Data
{
    /// <summary>
    /// Manipulate table LinkBack
    /// </summary>
    class LinkBackAccess
    {
        // for select
        internal static LinkBack Get(int ID)
        {
            LinkBack linkBack = null;
            Database db = DatabaseHelper.CreateDatabase();
            var cmd = db.GetSqlStringCommand(@"SELECT ID, ContentID, Type, Title, Excerpt, SourceUrl, BlogName, Created
FROM dbo.LinkBack
WHERE ID = @ID");
            db.AddInParameter(cmd, "ID", DbType.Int32, ID);
            using (IDataReader dr = db.ExecuteReader(cmd))
            {
                if (dr.Read())
                {
                    Fill(dr, out linkBack);
                }
            }
            return linkBack;
        }

        // for select
        internal static IList<LinkBack> GetByContent(int contentID)
        {
            IList<LinkBack> list = new List<LinkBack>();
            Database db = DatabaseHelper.CreateDatabase();
            string sql = @"
SELECT ID, ContentID, Type, Title, Excerpt, SourceUrl, BlogName, Created
FROM dbo.LinkBack
WHERE ContentID = @ContentID
";
            var cmd = db.GetSqlStringCommand(sql);
            db.AddInParameter(cmd, "ContentID", DbType.Int32, contentID);
            using (IDataReader dr = db.ExecuteReader(cmd))
            {
                Fill(dr, list);
            }

            return list;
        }

        // for select
        internal static LinkBack GetByUrl(int contentID, string sourceUrl)
        {
            LinkBack linkBack = null;
            Database db = DatabaseHelper.CreateDatabase();
            var cmd = db.GetSqlStringCommand(@"SELECT ID, ContentID, Type, Title, Excerpt, SourceUrl, BlogName, Created
FROM dbo.LinkBack
WHERE ContentID = @ContentID
AND SourceUrl = @SourceUrl");
            db.AddInParameter(cmd, "ContentID", DbType.Int32, contentID);
            db.AddInParameter(cmd, "SourceUrl", DbType.String, sourceUrl);
            using (IDataReader dr = db.ExecuteReader(cmd))
            {
                if (dr.Read())
                {
                    Fill(dr, out linkBack);
                }
            }
            return linkBack;
        }

        /// <summary>
        /// Get Queue item
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        internal static LinkBackQueue GetFromQueue(int ID)
        {
            LinkBackQueue linkBackQueue = null;
            Database db = DatabaseHelper.CreateDatabase();
            var cmd = db.GetSqlStringCommand(@"SELECT ID, ContentID, TargetUrl, Title, AbsoluteUrl, BlogName, Excerpt
FROM dbo.LinkBackQueue
WHERE ID = @ID");
            db.AddInParameter(cmd, "ID", DbType.Int32, ID);
            using (IDataReader dr = db.ExecuteReader(cmd))
            {
                if (dr.Read())
                {
                    Fill(dr, out linkBackQueue);
                }
            }
            return linkBackQueue;
        }

        /// <summary>
        /// Get all queue items
        /// </summary>
        /// <returns></returns>
        internal static IList<LinkBackQueue> GetQueue()
        {
            IList<LinkBackQueue> list = new List<LinkBackQueue>();
            Database db = DatabaseHelper.CreateDatabase();
            string sql = @"
SELECT ID, ContentID, TargetUrl, Title, AbsoluteUrl, BlogName, Excerpt
FROM dbo.LinkBackQueue
";
            using (IDataReader dr = db.ExecuteReader(db.GetSqlStringCommand(sql)))
            {
                Fill(dr, list);
            }

            return list;
        }

        /// <summary>
        /// Get queue item by content and target url
        /// </summary>
        /// <param name="contentID"></param>
        /// <param name="targetUrl"></param>
        /// <returns></returns>
        public static LinkBackQueue GetQueueByUrl(int contentID, string targetUrl)
        {
            LinkBackQueue linkBackQueue = null;
            Database db = DatabaseHelper.CreateDatabase();
            var cmd = db.GetSqlStringCommand(@"SELECT ID, ContentID, TargetUrl, Title, AbsoluteUrl, BlogName, Excerpt
FROM dbo.LinkBackQueue
WHERE ContentID = @ContentID
AND TargetUrl = @TargetUrl");
            db.AddInParameter(cmd, "ContentID", DbType.Int32, contentID);
            db.AddInParameter(cmd, "TargetUrl", DbType.String, targetUrl);
            using (IDataReader dr = db.ExecuteReader(cmd))
            {
                if (dr.Read())
                {
                    Fill(dr, out linkBackQueue);
                }
            }
            return linkBackQueue;
        }

        /// <summary>
        /// Insert a LinkBackQueue
        /// </summary>
        /// <param name="linkBackQueue"></param>
        /// <returns></returns>
        internal static bool Insert(LinkBackQueue linkBackQueue)
        {
            Database db = DatabaseHelper.CreateDatabase();
            var cmd = db.GetSqlStringCommand(
                    @"
INSERT INTO dbo.LinkBackQueue (
ContentID, TargetUrl, Title, AbsoluteUrl, BlogName, Excerpt
) VALUES (
@ContentID, @TargetUrl, @Title, @AbsoluteUrl, @BlogName, @Excerpt
)

SELECT CONVERT(int, SCOPE_IDENTITY())");
            db.AddInParameter(cmd, "ContentID", DbType.Int32, linkBackQueue.ContentID);
            db.AddInParameter(cmd, "TargetUrl", DbType.String, linkBackQueue.TargetUrl);
            db.AddInParameter(cmd, "Title", DbType.String, linkBackQueue.Title);
            db.AddInParameter(cmd, "AbsoluteUrl", DbType.String, linkBackQueue.AbsoluteUrl);
            db.AddInParameter(cmd, "BlogName", DbType.String, linkBackQueue.BlogName);
            db.AddInParameter(cmd, "Excerpt", DbType.String, linkBackQueue.Excerpt);
            // INSERT and SELECT run as one batch, so SCOPE_IDENTITY returns the key generated by
            // this insert; CONVERT to int on the server makes the unboxing cast valid.
            linkBackQueue.ID = (int)db.ExecuteScalar(cmd);

            return true;
        }

        /// <summary>
        /// Insert a LinkBack
        /// </summary>
        /// <param name="linkBack"></param>
        internal static bool Insert(LinkBack linkBack)
        {
            Database db = DatabaseHelper.CreateDatabase();
            var cmd = db.GetSqlStringCommand(
                @"
INSERT INTO dbo.LinkBack (
ContentID, Type, Title, Excerpt, SourceUrl, BlogName, Created
) VALUES (
@ContentID, @Type, @Title, @Excerpt, @SourceUrl, @BlogName, @Created
)

SELECT CONVERT(int, SCOPE_IDENTITY())");
            db.AddInParameter(cmd, "ContentID", DbType.Int32, linkBack.ContentID);
            // The LinkBackType is stored as its int value, and Fill casts it back.
            db.AddInParameter(cmd, "Type", DbType.Int32, linkBack.Type);
            db.AddInParameter(cmd, "Title", DbType.String, linkBack.Title);
            db.AddInParameter(cmd, "Excerpt", DbType.String, linkBack.Excerpt);
            db.AddInParameter(cmd, "SourceUrl", DbType.String, linkBack.SourceUrl);
            db.AddInParameter(cmd, "BlogName", DbType.String, linkBack.BlogName);
            db.AddInParameter(cmd, "Created", DbType.DateTime, linkBack.Created);
            linkBack.ID = (int)db.ExecuteScalar(cmd);
            return true;
        }

        /// <summary>
        /// Remove LinkBack
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        internal static bool Remove(int ID)
        {
            Database db = DatabaseHelper.CreateDatabase();
            var cmd = db.GetSqlStringCommand(@"
DELETE FROM LinkBack
WHERE ID = @ID");
            db.AddInParameter(cmd, "ID", DbType.Int32, ID);
            // Converts the affected-row count to bool: 1 deleted row gives true, 0 gives false.
            return Convert.ToBoolean(db.ExecuteNonQuery(cmd));
        }

        /// <summary>
        /// Deletes all link backs of a content item; returns true if at least one row went, so a
        /// content item with none gives false.
        /// </summary>
        internal static bool RemoveFromContent(int contentID)
        {
            Database db = DatabaseHelper.CreateDatabase();
            var cmd = db.GetSqlStringCommand(@"
DELETE FROM LinkBack
WHERE ContentID = @ContentID");
            db.AddInParameter(cmd, "ContentID", DbType.Int32, contentID);
            return Convert.ToBoolean(db.ExecuteNonQuery(cmd));
        }

        /// <summary>
        /// Remove LinkBackQueue
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        internal static bool RemoveFromQueue(int? ID)
        {
            Database db = DatabaseHelper.CreateDatabase();
            var cmd = db.GetSqlStringCommand(@"
DELETE FROM LinkBackQueue");
            if (ID.HasValue)
            {
                cmd.CommandText += @"
WHERE ID = @ID";
                db.AddInParameter(cmd, "ID", DbType.Int32, ID);
            }
            return Convert.ToBoolean(db.ExecuteNonQuery(cmd));
        }

        /// <summary>
        /// Update LinkBack
        /// </summary>
        /// <param name="linkback"></param>
        /// <returns></returns>
        internal static bool Update(LinkBack linkback)
        {
            Database db = DatabaseHelper.CreateDatabase();
            var cmd = db.GetSqlStringCommand(@"
UPDATE LinkBack
SET ContentID = @ContentID, 
Type = @Type, 
Title = @Title, 
Excerpt = @Excerpt, 
SourceUrl = @SourceUrl, 
BlogName = @BlogName
WHERE ID = @ID");
            db.AddInParameter(cmd, "ID", DbType.Int32, linkback.ID);
            db.AddInParameter(cmd, "ContentID", DbType.Int32, linkback.ContentID);
            db.AddInParameter(cmd, "Type", DbType.Int32, linkback.Type);
            db.AddInParameter(cmd, "Title", DbType.String, linkback.Title);
            db.AddInParameter(cmd, "Excerpt", DbType.String, linkback.Excerpt);
            db.AddInParameter(cmd, "SourceUrl", DbType.String, linkback.SourceUrl);
            db.AddInParameter(cmd, "BlogName", DbType.String, linkback.BlogName);
            return Convert.ToBoolean(db.ExecuteNonQuery(cmd));
        }

        #region Fill Data

        /// <summary>
        /// Maps the reader's current row, so the caller must have called Read first. Ordinals
        /// follow the SELECT order ID, ContentID, Type, Title, Excerpt, SourceUrl, BlogName,
        /// Created; the four text columns may be NULL and become null, while a NULL in ID,
        /// ContentID, Type or Created would make the typed getters throw.
        /// </summary>
        static void Fill(IDataReader dr, out LinkBack linkBack)
        {
            linkBack = new LinkBack();
            linkBack.ID = dr.GetInt32(0);
            linkBack.ContentID = dr.GetInt32(1);
            // The cast does no range check, so a stored int with no LinkBackType member still
            // becomes an enum value.
            linkBack.Type = (LinkBackType)dr.GetInt32(2);
            linkBack.Title = dr.IsDBNull(3) ? null : dr.GetString(3);
            linkBack.Excerpt = dr.IsDBNull(4) ? null : dr.GetString(4);
            linkBack.SourceUrl = dr.IsDBNull(5) ? null : dr.GetString(5);
            linkBack.BlogName = dr.IsDBNull(6) ? null : dr.GetString(6);
            linkBack.Created = dr.GetDateTime(7);
        }

        /// <summary>
        /// Maps a queue row in the order ID, ContentID, TargetUrl, Title, AbsoluteUrl, BlogName,
        /// Excerpt; only ID and ContentID are read as non-null.
        /// </summary>
        static void Fill(IDataReader dr, out LinkBackQueue linkBackQueue)
        {
            linkBackQueue = new LinkBackQueue();
            linkBackQueue.ID = dr.GetInt32(0);
            linkBackQueue.ContentID = dr.GetInt32(1);
            linkBackQueue.TargetUrl = dr.IsDBNull(2) ? null : dr.GetString(2);
            linkBackQueue.Title = dr.IsDBNull(3) ? null : dr.GetString(3);
            linkBackQueue.AbsoluteUrl = dr.IsDBNull(4) ? null : dr.GetString(4);
            linkBackQueue.BlogName = dr.IsDBNull(5) ? null : dr.GetString(5);
            linkBackQueue.Excerpt = dr.IsDBNull(6) ? null : dr.GetString(6);
        }

        /// <summary>
        /// Reads until the result set ends, adding one object per row; the out overload builds each
        /// object, so the list receives a fresh instance for every row.
        /// </summary>
        static void Fill(IDataReader dr, IList<LinkBackQueue> list)
        {
            LinkBackQueue linkBackQueue = null;
            while (dr.Read())
            {
                linkBackQueue = new LinkBackQueue();
                Fill(dr, out linkBackQueue);
                list.Add(linkBackQueue);
            }
        }

        /// <summary>
        /// Runs the same loop for LinkBack rows; an empty result leaves the list unchanged.
        /// </summary>
        static void Fill(IDataReader dr, IList<LinkBack> list)
        {
            LinkBack linkBack = null;
            while (dr.Read())
            {
                linkBack = new LinkBack();
                Fill(dr, out linkBack);
                list.Add(linkBack);
            }
        }

        #endregion
    }
}
