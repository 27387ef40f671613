/*
 * Reads and replaces per-content access rules kept in two tables: UserAccess holds the mask the
 * current user has on a content item, and AccessControl holds entries for a user or a user group
 * on an item. GetAccessControlList turns AccessControl rows into entries through Fill.
 * SetAccessControlList rewrites the entries of one item, or of the item and all its descendants,
 * in one SQL batch inside a transaction.
 */
using Sysazo.Incentive.Helpers;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;
using Microsoft.Practices.EnterpriseLibrary.Data;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;

namespace Sysazo.Incentive.Data
{
    class AccessControlAccess
    {
        internal static Model.AccessMask GetAccessMask(int contentID)
        {
            Database sqlDatabase = DatabaseHelper.CreateDatabase();

            const string sqlCommand = @"
SELECT AccessMask
FROM UserAccess
WHERE UserID = @UserID
AND ContentID = @ContentID";

            DbCommand command = sqlDatabase.GetSqlStringCommand(sqlCommand);
            sqlDatabase.AddInParameter(command, "UserID", DbType.Int32, UserManager.CurrentUser.ID);
            sqlDatabase.AddInParameter(command, "ContentID", DbType.Int32, contentID);

            // When the user has no UserAccess row for this content, the scalar is null and
            // Convert.ToByte gives 0, so the result is the mask whose numeric value is 0.
            return (AccessMask)Convert.ToByte(sqlDatabase.ExecuteScalar(command));
        }

        internal static IList<Model.AccessControlEntry> GetAccessControlList(int contentID)
        {
            IList<Model.AccessControlEntry> aclList = new List<Model.AccessControlEntry>();

            Database sqlDatabase = DatabaseHelper.CreateDatabase();

            const string sqlCommand = @"SELECT UserID, UserGroupID, AccessMask
FROM AccessControl
WHERE ContentID = @ContentID";

            DbCommand command = sqlDatabase.GetSqlStringCommand(sqlCommand);
            sqlDatabase.AddInParameter(command, "ContentID", DbType.Int32, contentID);

            using (IDataReader dr = sqlDatabase.ExecuteReader(command))
            {
                Fill(dr, aclList);
            }

            return aclList;
        }

        /// <summary>
        /// Returns true when ExecuteNonQuery reports a non-zero row count for the whole batch. The
        /// scope is completed only after the batch has run, so an exception rolls back the delete
        /// and the inserts together.
        /// </summary>
        internal static bool SetAccessControlList(int contentID, IList<Model.AccessControlEntry> acl, bool recursive, Model.AccessMask mask)
        {
            bool retVal = false;

            using (System.Transactions.TransactionScope tscope = new System.Transactions.TransactionScope())
            {
                string sqlCommand;
                if (recursive)
                {
                    // The recursive CTE follows ParentId down from the given item, so #Access
                    // holds the item and every descendant.
                    sqlCommand = @"
WITH Hierarchy AS (
   SELECT c.ID
   FROM Content c
   WHERE ID = @ContentID
   UNION ALL
   SELECT c.ID
   FROM Content c JOIN Hierarchy h ON c.ParentId = h.Id
)
SELECT ID 
INTO dbo.#Access
FROM Hierarchy";

                    // For a non-admin with a mask, only items where the user's UserAccess mask has
                    // every requested bit are kept: held 0b0111 with required 0b0101 gives 0b0101
                    // and passes, while held 0b0011 gives 0b0001 and is dropped.
                    if (!UserManager.CurrentUser.IsAdmin && mask != Model.AccessMask.None)
                    {
                        sqlCommand += @"
JOIN UserAccess ON Hierarchy.ID = UserAccess.ContentID
WHERE UserAccess.UserID = @UserID
AND AccessMask & @AccessMask = @AccessMask;";

                    }
                }
                else
                {

                    sqlCommand = @"
SELECT ID
INTO dbo.#Access
FROM Content{0}
WHERE ID = @ContentID{1};";

                    if (!UserManager.CurrentUser.IsAdmin && mask != Model.AccessMask.None)
                    {
                        // {0} takes the join and {1} the extra conditions; without the filter both
                        // become empty strings, so no braces reach SQL.
                        sqlCommand = String.Format(sqlCommand,
@"
JOIN UserAccess ON Content.ID = UserAccess.ContentID",
@"
AND UserAccess.UserID = @UserID
AND UserAccess.AccessMask & @AccessMask = @AccessMask");

                    }
                    else
                    {
                        sqlCommand = String.Format(sqlCommand, "", "");
                    }
                }

                // Old entries for every ID in #Access are deleted first, so an empty acl leaves
                // those items with no entries.
                sqlCommand += @"
DELETE FROM dbo.AccessControl 
WHERE EXISTS (
  SELECT ID 
  FROM dbo.#Access
  WHERE #Access.ID = AccessControl.ContentID
);";


                // Each entry becomes one INSERT that copies it to every ID in #Access; a null user
                // or group ID is written as the literal NULL, and the mask as its byte value.
                foreach (Model.AccessControlEntry item in acl)
                {
                    sqlCommand += String.Format(@"
INSERT INTO AccessControl (UserId, UserGroupId, ContentId, AccessMask)
SELECT {0}, {1}, ID, {2} FROM dbo.#Access;",
                        ((item.UserID == null) ? "NULL" : item.UserID.ToString()),
                        ((item.UserGroupID == null) ? "NULL" : item.UserGroupID.ToString()),
                        ((Byte)item.AccessMask));
                }

                sqlCommand += @"
DROP TABLE dbo.#Access;";

                Database sqlDatabase = DatabaseHelper.CreateDatabase();
                DbCommand command = sqlDatabase.GetSqlStringCommand(sqlCommand);
                sqlDatabase.AddInParameter(command, "ContentID", DbType.Int32, contentID);

                if (mask != Model.AccessMask.None)
                {
                    sqlDatabase.AddInParameter(command, "UserID", DbType.Int32, UserManager.CurrentUser.ID);
                    sqlDatabase.AddInParameter(command, "AccessMask", DbType.Byte, mask);
                }

                retVal = Convert.ToBoolean(sqlDatabase.ExecuteNonQuery(command));
                tscope.Complete();
            }
            return retVal;
        }

        /// <summary>
        /// Expects columns in the order UserID, UserGroupID, AccessMask; the first two may be NULL.
        /// </summary>
        protected static void Fill(IDataReader dr, IList<Model.AccessControlEntry> list)
        {
            Model.AccessControlEntry acl = null;
            while (dr.Read())
            {
                acl = new Model.AccessControlEntry();
                acl.UserID = dr.IsDBNull(0) ? (int?)null : dr.GetInt32(0);
                acl.UserGroupID = dr.IsDBNull(1) ? (int?)null : dr.GetInt32(1);
                acl.AccessMask = (AccessMask)dr.GetByte(2);

                list.Add(acl);
            }
        }
    }
}
