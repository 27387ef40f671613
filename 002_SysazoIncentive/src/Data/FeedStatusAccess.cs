/*
 * Reads and writes rows of dbo.FeedStatus, each a dated message tied to a feed ID. Every method
 * opens its own Database through DatabaseHelper.CreateDatabase and runs one parameterized command,
 * so no state is kept between calls. Reads pass their reader to Fill, which maps columns by
 * position. GetByFeed pages a feed's rows newest first and can fetch the total count in the same
 * round trip.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Sysazo.Incentive.Model;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Helpers;

namespace Sysazo.Incentive.Data
{
    /// <summary>
    /// Manipulate table FeedStatus
    /// </summary>
    class FeedStatusAccess
    {
        const string SelectColumns = "FeedStatus.ID, FeedStatus.FeedID, FeedStatus.Updated, FeedStatus.Message";

        /// <summary>
        /// Ordinals used by Fill: the values 0 to 3 must match the column order of every SELECT
        /// whose reader reaches Fill, so reordering these members would misread columns.
        /// </summary>
        private enum Column
        {
            ID,
            FeedID,
            Updated,
            Message
        }

        /// <summary>
        /// Returns the row with the given ID, or null when none matches; Fill collects rows into a
        /// list and only its first entry is returned.
        /// </summary>
        internal static FeedStatus Get(int id)
        {
            IList<FeedStatus> list = new List<FeedStatus>();
            Database db = DatabaseHelper.CreateDatabase();
            var cmd = db.GetSqlStringCommand(@"
SELECT FeedStatus.ID, FeedStatus.FeedID, FeedStatus.Updated, FeedStatus.Message
FROM dbo.FeedStatus
WHERE ID = @ID");
            db.AddInParameter(cmd, "ID", DbType.Int32, id);
            using (IDataReader dr = db.ExecuteReader(cmd))
            {
                Fill(dr, list);
            }
            if (list.Count > 0)
            {
                return list[0];
            }
            return null;
        }

        /// <summary>
        /// Returns one page of a feed's rows, newest Updated first, as a PagedList. Pass
        /// totalItemCount as 0 to have it counted; a non-zero value is taken as already known and
        /// passed through unchanged.
        /// </summary>
        internal static PagedList<FeedStatus> GetByFeed(int feedID, int pageIndex, int pageSize, ref int totalItemCount)
        {
            // For example, pageIndex 2 and pageSize 10 give start 20.
            int start = pageIndex * pageSize; //startIndex is 0 based
            // The CTE keeps start + pageSize rows, 30 in that example, and the outer RowNumber >
            // 20 filter leaves rows 21 to 30. With pageSize 0, start is 0 and no TOP is added, so
            // every row of the feed comes back.
            string pageClause = (pageSize > 0) ? " TOP " + (start + pageSize) : string.Empty;
            string orderClause = "Updated DESC";
            IList<FeedStatus> list = new List<FeedStatus>();
            Database db = DatabaseHelper.CreateDatabase();
            var sqlDbCommand = db.GetSqlStringCommand(@"
WITH Rows AS (
  SELECT{0} FeedStatus.ID, FeedStatus.FeedID, FeedStatus.Updated, FeedStatus.Message, ROW_NUMBER() OVER (ORDER BY {1}) RowNumber 
  FROM dbo.FeedStatus
  WHERE FeedID = @FeedID
)
SELECT *
FROM Rows
WHERE RowNumber > @Start");
            // Fills {0} with the TOP clause, which carries its own leading space, and {1} with the
            // ROW_NUMBER ordering.
            sqlDbCommand.CommandText = string.Format(sqlDbCommand.CommandText, pageClause, orderClause);
            if (totalItemCount == 0)
            {
                // The count comes back as a second result set of the same reader.
                sqlDbCommand.CommandText += @";
                
SELECT COUNT(*)
FROM dbo.FeedStatus
WHERE FeedID = @FeedID";
            }
            db.AddInParameter(sqlDbCommand, "FeedID", DbType.Int32, feedID);
            db.AddInParameter(sqlDbCommand, "Start", DbType.Int32, start);
            using (var dr = db.ExecuteReader(sqlDbCommand))
            {
                // SELECT * also returns RowNumber as a fifth column, which Fill ignores because it
                // reads only ordinals 0 to 3.
                Fill(dr, list);
                // NextResult is false when no count statement was appended, leaving totalItemCount
                // as passed in.
                if (dr.NextResult() && dr.Read())
                {
                    totalItemCount = dr.GetInt32(0);
                }
            }

            return new PagedList<FeedStatus>(list, pageIndex, pageSize, totalItemCount);
        }

        /// <summary>
        /// Get count of all items
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        internal static int GetCount(int ID)
        {
            Database db = DatabaseHelper.CreateDatabase();
            var cmd = db.GetSqlStringCommand(@"
SELECT COUNT(*)
FROM dbo.FeedStatus
WHERE FeedID = @FeedID");
            db.AddInParameter(cmd, "FeedID", DbType.Int32, ID);
            return (int)db.ExecuteScalar(cmd);
        }

        /// <summary>
        /// Insert item
        /// </summary>
        /// <param name="feedStatus"></param>
        internal static void Insert(FeedStatus feedStatus)
        {
            Database db = DatabaseHelper.CreateDatabase();
            var cmd = db.GetSqlStringCommand(@"
INSERT INTO dbo.FeedStatus (
  FeedID, Updated, Message
)
VALUES (
  @FeedID, @Updated, @Message
);

SELECT CONVERT(int, SCOPE_IDENTITY())");
            db.AddInParameter(cmd, "@FeedID", DbType.Int32, feedStatus.FeedID);
            db.AddInParameter(cmd, "@Updated", DbType.DateTime, feedStatus.Updated);
            db.AddInParameter(cmd, "@Message", DbType.String, feedStatus.Message);
            // INSERT and SELECT run in one batch, so SCOPE_IDENTITY yields this insert's key; the
            // server-side CONVERT makes the int cast valid, and the key is written back onto
            // feedStatus.
            feedStatus.ID = (int)db.ExecuteScalar(cmd);
        }

        /// <summary>
        /// Remove item
        /// </summary>
        /// <param name="id"></param>
        internal static void Remove(int id)
        {
            Database db = DatabaseHelper.CreateDatabase();
            var cmd = db.GetSqlStringCommand(@"
DELETE FROM dbo.FeedStatus
WHERE ID = @ID");
            db.AddInParameter(cmd, "ID", DbType.Int32, id);
            db.ExecuteNonQuery(cmd);
        }

        internal static void RemoveAllItems(int feedID)
        {
            Database db = DatabaseHelper.CreateDatabase();
            var cmd = db.GetSqlStringCommand(@"
DELETE FROM dbo.FeedStatus
WHERE FeedID = @FeedID");
            db.AddInParameter(cmd, "FeedID", DbType.Int32, feedID);
            db.ExecuteNonQuery(cmd);
        }
        
        /// <summary>
        /// Update item
        /// </summary>
        /// <param name="feedStatus"></param>
        internal static void Update(FeedStatus feedStatus)
        {
            Database db = DatabaseHelper.CreateDatabase();
            var cmd = db.GetSqlStringCommand(@"
UPDATE dbo.FeedStatus SET
  FeedID = @FeedID, 
  Updated = @Updated, 
  Message = @Message
WHERE ID = @ID
");
            db.AddInParameter(cmd, "@ID", DbType.Int32, feedStatus.ID);
            db.AddInParameter(cmd, "@FeedID", DbType.Int32, feedStatus.FeedID);
            db.AddInParameter(cmd, "@Updated", DbType.DateTime, feedStatus.Updated);
            db.AddInParameter(cmd, "@Message", DbType.String, feedStatus.Message);
            // Overwrites FeedID, Updated and Message of the row with feedStatus.ID; if no row has
            // that ID nothing changes and no error is raised.
            db.ExecuteNonQuery(cmd);
        }

        #region Fill Data

        /// <summary>
        /// Appends one FeedStatus per remaining row of the current result set. Only Message is
        /// checked for DBNull and becomes null; a NULL in the other columns would make the typed
        /// getters throw.
        /// </summary>
        static void Fill(IDataReader dr, IList<FeedStatus> list)
        {
            FeedStatus feedStatus = null;
            while (dr.Read())
            {
                feedStatus = new FeedStatus();
                feedStatus.ID = dr.GetInt32((int)Column.ID);
                feedStatus.FeedID = dr.GetInt32((int)Column.FeedID);
                feedStatus.Updated = dr.GetDateTime((int)Column.Updated);
                feedStatus.Message = dr.IsDBNull((int)Column.Message) ? null : dr.GetString((int)Column.Message);
                list.Add(feedStatus);
            }
        }

        #endregion
    }
}
