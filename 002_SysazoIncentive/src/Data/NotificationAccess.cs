/*
 * Reads and writes Notification rows, each linking a user to a content item with a Recursive flag,
 * through Enterprise Library commands built from inline SQL. Each method creates its own Database
 * from DatabaseHelper and runs one parameterized batch, so calls share no state and need no set
 * order. Single-row reads map through Fill(ref), and paged reads map through Fill(list).
 * GetSubscribers walks the content's ancestors in SQL and joins users and access masks.
 * FillInternal then keeps one entry per user, with a reason title and an absolute URL.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using Sysazo.Incentive.Model;
using Sysazo.Incentive.Helpers;
using System.Data.Common;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Sysazo.Incentive.Collections;

namespace Sysazo.Incentive.Data
{
    class NotificationAccess
    {
        /// <summary>
        /// The batch inserts the row and then selects SCOPE_IDENTITY in the same scope, so
        /// ExecuteScalar returns the new key and it is written back into item.ID. The method
        /// returns true whenever no exception is thrown.
        /// </summary>
        internal static bool Insert(Notification item)
        {
            Database database = DatabaseHelper.CreateDatabase();

            DbCommand command = database.GetSqlStringCommand(@"
INSERT INTO dbo.Notification (
    UserID, ContentID, Recursive
) VALUES (
    @UserID, @ContentID, @Recursive
)

SELECT CONVERT(int, SCOPE_IDENTITY())");

            database.AddInParameter(command, "UserID", DbType.Int32, item.UserID);
            database.AddInParameter(command, "ContentID", DbType.Int32, item.ContentID);
            database.AddInParameter(command, "Recursive", DbType.Boolean, item.Recursive);

            // The CONVERT(int, ...) in the SQL is what lets this plain int cast succeed;
            // SCOPE_IDENTITY on its own yields a numeric value, which would arrive as a decimal.
            item.ID = (int)database.ExecuteScalar(command);

            return true;
        }

        /// <summary>
        /// Convert.ToBoolean turns the affected-row count into the result: 1 gives true, and 0 (no
        /// row with this ID) gives false.
        /// </summary>
        internal static bool Update(Notification item)
        {
            Database database = DatabaseHelper.CreateDatabase();

            DbCommand command = database.GetSqlStringCommand(@"
UPDATE Notification 
SET UserID = @UserID, 
ContentID = @ContentID, 
Recursive = @Recursive
WHERE ID = @ID");

            database.AddInParameter(command, "ID", DbType.Int32, item.ID);
            database.AddInParameter(command, "UserID", DbType.Int32, item.UserID);
            database.AddInParameter(command, "ContentID", DbType.Int32, item.ContentID);
            database.AddInParameter(command, "Recursive", DbType.Boolean, item.Recursive);

            return Convert.ToBoolean(database.ExecuteNonQuery(command));
        }

        internal static bool Remove(int? id)
        {
            Database database = DatabaseHelper.CreateDatabase();

            DbCommand command = database.GetSqlStringCommand(@"
DELETE FROM Notification");

            if (id.HasValue)
            {
                command.CommandText = command.CommandText +  @"
WHERE ID = @ID";
                database.AddInParameter(command, "ID", DbType.Int32, id);
            }

            return Convert.ToBoolean(database.ExecuteNonQuery(command));
        }

        /// <summary>
        /// Deletes every row for the user and content pair rather than one row by key, so any
        /// duplicate subscriptions for that pair go too.
        /// </summary>
        internal static bool Remove(int userID, int contentID)
        {
            Database database = DatabaseHelper.CreateDatabase();

            DbCommand command = database.GetSqlStringCommand(@"
DELETE FROM Notification
WHERE UserID = @UserID AND ContentID = @ContentID");

            database.AddInParameter(command, "UserID", DbType.Int32, userID);
            database.AddInParameter(command, "ContentID", DbType.Int32, contentID);

            return Convert.ToBoolean(database.ExecuteNonQuery(command));
        }

        /// <summary>
        /// The result stays null when no row matches, because Fill is reached only after a
        /// successful Read. The SELECT column order must match the ordinals used by Fill.
        /// </summary>
        internal static Notification Get(int id)
        {
            Notification item = null;

            Database database = DatabaseHelper.CreateDatabase();

            var command = database.GetSqlStringCommand(@"SELECT ID, UserID, ContentID, Recursive
FROM Notification
WHERE ID = @ID");

            database.AddInParameter(command, "ID", DbType.Int32, id);

            using (IDataReader dr = database.ExecuteReader(command))
            {
                if (dr.Read())
                {
                    Fill(dr, ref item);
                }
            }

            return item;
        }

        /// <summary>
        /// Only the first matching row is read, so if several rows exist for the pair, the rest are
        /// ignored.
        /// </summary>
        internal static Notification Get(int userID, int contentID)
        {
 
            Notification item = null;

            Database database = DatabaseHelper.CreateDatabase();

            var command = database.GetSqlStringCommand(@"
SELECT ID, UserID, ContentID, Recursive
FROM Notification
WHERE UserID = @UserID AND ContentID = @ContentID");

            database.AddInParameter(command, "UserID", DbType.Int32, userID);
            database.AddInParameter(command, "ContentID", DbType.Int32, contentID);


            using (IDataReader dr = database.ExecuteReader(command))
            {
                if (dr.Read())
                {
                    Fill(dr, ref item);
                }
            }

            return item;
        }

        /// <summary>
        /// Paging example: pageIndex 2 and pageSize 10 give startIndex 20 and endIndex 30. The CTE
        /// numbers the TOP 30 rows by ID, and the outer query keeps RowNumber &gt; 20, which is
        /// rows 21 to 30. If endIndex is 0 or less, TOP is omitted.
        /// </summary>
        internal static PagedList<Notification> Get(int userID, int pageIndex, int pageSize)
        {

            IList<Notification> items = new List<Notification>();

            Database database = DatabaseHelper.CreateDatabase();

            int startIndex = pageIndex * pageSize;
            int endIndex = startIndex + pageSize;
            int totalRowCount = 0;

            // Specifying 'TOP' to take advantage of paging optimization
            string top = (endIndex <= 0) ? "" : " TOP " + endIndex;
            string order = "ID ASC";
            string where = "WHERE UserID = @UserID";

            string commandText = @"WITH PageIndex AS (
  SELECT{0} ROW_NUMBER() OVER (ORDER BY {1}) RowNumber, 
            ID, UserID, ContentID, Recursive
FROM dbo.[Notification]
  {2}
)
SELECT ID, UserID, ContentID, Recursive
FROM PageIndex
WHERE RowNumber > @StartRow;
";

            // If this is the first page,  perform second query 
            // to find the total row count
            if (totalRowCount == 0)
            {
                // totalRowCount is still zero here, so the count query is appended on every call
                // and produces a second result set.
                commandText += @"
SELECT COUNT(*) TotalRowCount
FROM dbo.[Notification]
{2}";
            }

            // {2} appears in both queries, so the count uses the same UserID filter as the page.
            commandText = string.Format(commandText, top, order, where);

            DbCommand command = database.GetSqlStringCommand(commandText);

            // Add database parameters
            database.AddInParameter(command, "StartRow", DbType.Int32, startIndex);
            database.AddInParameter(command, "UserID", DbType.Int32, userID);

            using (IDataReader dr = database.ExecuteReader(command))
            {
                // Fill consumes the whole first result set; only then can NextResult move to the
                // count. If there is no count row, totalRowCount stays 0.
                Fill(dr, items);

                // Check to see if we're fetching the first page...
                if (dr.NextResult() && dr.Read())
                {
                    // ...we are, so grab total row count from second result set
                    totalRowCount = dr.GetInt32(0);
                }
            }

            // Return results

            return new PagedList<Notification>(items, pageIndex, pageSize, totalRowCount);
        }

        /// <summary>
        /// The CTE starts at the content item (Depth 1) and climbs through ParentID, so the parent
        /// gets 0 and the grandparent -1. Only visible ancestors go into #Hierarchy. Subscribers
        /// must be enabled, have an email, and be admins or hold the Read bit in UserAccess for the
        /// requested item. Rows are ordered by user and then Depth DESC, so each user's nearest
        /// subscription comes first.
        /// </summary>
        internal static IList<Notification> GetSubscribers(int contentID)
        {
            IList<Notification> items = new List<Notification>();

            string commandText = string.Format(@"
WITH Hierarchy AS (
   SELECT c.ID, c.Slug, c.ParentID, c.Title, c.Visible, c.Type, 1 as Depth
   FROM Content c
   WHERE ID = @ContentID
   UNION ALL
   SELECT c.ID, c.Slug, c.ParentID, c.Title, c.Visible, c.Type, h.Depth - 1 as Depth
   FROM Content c JOIN Hierarchy h ON h.ParentId = c.Id
)
SELECT ID, Slug, Title, [Type], depth
INTO #Hierarchy
FROM Hierarchy
WHERE Visible = 1
ORDER BY Depth;

SELECT N.UserID, N.ID, N.ContentID, N.[Recursive], 
	   #Hierarchy.Title,
	   U.Name, U.Email, #Hierarchy.Slug, #Hierarchy.Type, #Hierarchy.Depth, U.IsAdmin, UA.AccessMask, U.Enabled
FROM [Notification] As N
JOIN #Hierarchy ON N.ContentID = #Hierarchy.ID
JOIN [User] As U ON N.UserID = U.ID
LEFT JOIN UserAccess As UA ON UA.ContentID = @ContentID AND UA.UserID = N.UserID
WHERE (U.IsAdmin = 1 Or UA.AccessMask & @AccessMaskRead = @AccessMaskRead) AND U.Email IS NOT NULL AND U.Enabled = 1
ORDER BY N.UserID, #Hierarchy.Depth DESC;

DROP TABLE #Hierarchy;");

            Database database = DatabaseHelper.CreateDatabase();

            DbCommand command = database.GetSqlStringCommand(commandText);

            database.AddInParameter(command, "ContentID", DbType.Int32, contentID);
            // Passed as a byte so the SQL bitwise AND against AccessMask tests just the Read bit.
            database.AddInParameter(command, "AccessMaskRead", DbType.Byte, AccessMask.Read);

            using (IDataReader dr = database.ExecuteReader(command))
            {
                FillInternal(dr, items, contentID);
            }

            return items;
        }

        /// <summary>
        /// Replaces whatever item referenced with a new Notification read from ordinals 0 to 3. The
        /// reader must already be on a row.
        /// </summary>
        private static void Fill(IDataReader dr, ref Notification item)
        {
            item = new Notification();

            item.ID = dr.GetInt32(0);
            item.UserID = dr.GetInt32(1);
            item.ContentID = dr.GetInt32(2);
            item.Recursive = dr.GetBoolean(3);
        }

        /// <summary>
        /// Reads every remaining row of the current result set and appends one Notification per
        /// row.
        /// </summary>
        private static void Fill(IDataReader dr, IList<Notification> list)
        {
            Notification item = null;

            while (dr.Read())
            {
                item = new Notification();
                Fill(dr, ref item);
                list.Add(item);
            }
        }

        /// <summary>
        /// Relies on the ordering from GetSubscribers: UserID groups rows, and the first accepted
        /// row per user wins. A rejected row leaves previousUserID unchanged, so later rows for the
        /// same user are still tried. Example: user 5 has a non-recursive subscription on the
        /// parent (Depth 0) and a recursive one on the grandparent (Depth -1). The parent row is
        /// skipped, and the grandparent row is added, so its title becomes ReasonName.
        /// </summary>
        private static void FillInternal(IDataReader dr, IList<Notification> list, int contentID)
        {
            Notification item = null;

            int? previousUserID = null;
            while (dr.Read())
            {
                // The ordinals here follow the GetSubscribers SELECT: 0 UserID, 1 ID, 2 ContentID,
                // 3 Recursive, 4 Title, 5 Name, 6 Email, 7 Slug, 8 Type.
                if (!previousUserID.HasValue || previousUserID.Value != dr.GetInt32(0))  // Remove duplicates and add highest reason in order
                {
                    // Reason 1 - No recursive notification for this content
                    if (dr.GetBoolean(3) == false)
                    {
                        // contentID's do not match
                        if (!dr.GetInt32(2).Equals(contentID))
                            continue;  // Don't include            
                    }

                    item = new Notification();

                    // Set only after a row passes the recursion check, so skipped rows do not
                    // block the user's later rows.
                    previousUserID = dr.GetInt32(0);

                    item.ID = dr.GetInt32(1);
                    item.UserID = (int)previousUserID;
                    item.ContentID = dr.GetInt32(2);
                    item.Recursive = dr.GetBoolean(3);
                    item.ReasonName = dr.GetString(4);
                    item.UserName = dr.GetString(5);
                    item.UserEmail = dr.IsDBNull(6) ? null : dr.GetString(6);

                    // When UserManager finds the user, its Email replaces the value read from the
                    // query.
                    var user = Sysazo.Incentive.Logic.UserManager.Get(item.UserID);

                    if (user != null)
                    {
                        item.UserEmail = user.Email;
                    }                    

                    // Type is read as a byte and mapped to a URL segment before the slug. For
                    // example, an Article with slug "home" becomes RootUrl + "wiki/home", and any
                    // other type gets "#".
                    switch ((ContentType)dr.GetByte(8))
                    {
                        case ContentType.Article:
                            item.AbsoluteUrl = Configuration.IncentiveConfiguration.Current.RootUrl + "wiki/" + dr.GetString(7);
                            break;
                        case ContentType.Blog:
                            item.AbsoluteUrl = Configuration.IncentiveConfiguration.Current.RootUrl + "blog/" + dr.GetString(7);
                            break;
                        case ContentType.Post:
                            item.AbsoluteUrl = Configuration.IncentiveConfiguration.Current.RootUrl + "post/" + dr.GetString(7);
                            break;
                        default:
                            item.AbsoluteUrl = "#";
                            break;
                    }

                    list.Add(item);
                }
            }
        }
    }
}
