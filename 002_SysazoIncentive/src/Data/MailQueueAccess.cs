/*
 * Stores outgoing mail messages in the MailQueue table and reads them back, either one by ID or a
 * page at a time filtered by status. Inserts, updates, status resets and deletes each run one
 * parameterised command on a fresh Database from DatabaseHelper. Both kinds of read build
 * MailQueue objects through the Fill overloads, which rely on the column order shared by the
 * SELECT statements.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Helpers;
using Sysazo.Incentive.Model;
using Microsoft.Practices.EnterpriseLibrary.Data;

namespace Sysazo.Incentive.Data
{
    class MailQueueAccess
    {
        /// <summary>
        /// Assigns the new identity to mailQueue.ID and returns true; a failed insert surfaces as
        /// an exception, not as false.
        /// </summary>
        internal static bool Insert(MailQueue mailQueue)
        {
            // SCOPE_IDENTITY is converted to int so that the cast of the scalar to int succeeds.
            const string sqlCommand = @"
INSERT INTO dbo.MailQueue (
Sender, Recipient, Subject, Body, Html, Created, StatusCode, StatusMessage
) VALUES (
@Sender, @Recipient, @Subject, @Body, @Html, @Created, @StatusCode, @StatusMessage
)

SELECT CONVERT(int, SCOPE_IDENTITY())";


            Database sqlDatabase = DatabaseHelper.CreateDatabase();
            DbCommand command = sqlDatabase.GetSqlStringCommand(sqlCommand);

            sqlDatabase.AddInParameter(command, "Sender", DbType.String, mailQueue.Sender);
            sqlDatabase.AddInParameter(command, "Recipient", DbType.String, mailQueue.Recipient);
            sqlDatabase.AddInParameter(command, "Subject", DbType.String, mailQueue.Subject);
            sqlDatabase.AddInParameter(command, "Body", DbType.String, mailQueue.Body);
            sqlDatabase.AddInParameter(command, "Html", DbType.Boolean, mailQueue.Html);
            // Created is always set to the current UTC time; any value already on mailQueue is not
            // used.
            sqlDatabase.AddInParameter(command, "Created", DbType.DateTime, DateTime.UtcNow);
            // The status enum is stored as a 16-bit number.
            sqlDatabase.AddInParameter(command, "StatusCode", DbType.Int16, Convert.ToInt16(mailQueue.Status));
            sqlDatabase.AddInParameter(command, "StatusMessage", DbType.String, mailQueue.StatusMessage);

            mailQueue.ID = (int)sqlDatabase.ExecuteScalar(command);
            return true;
        }

        /// <summary>
        /// Returns true if the row with mailQueue.ID was changed; Created keeps its stored value.
        /// </summary>
        internal static bool Update(MailQueue mailQueue)
        {
            const string sqlCommand = @"
UPDATE MailQueue 
SET Sender = @Sender, 
Recipient = @Recipient, 
Subject = @Subject, 
Body = @Body, 
Html = @Html, 
StatusCode = @StatusCode, 
StatusMessage = @StatusMessage
WHERE ID = @ID";

            Database sqlDatabase = DatabaseHelper.CreateDatabase();
            DbCommand command = sqlDatabase.GetSqlStringCommand(sqlCommand);

            sqlDatabase.AddInParameter(command, "ID", DbType.Int32, mailQueue.ID);
            sqlDatabase.AddInParameter(command, "Sender", DbType.String, mailQueue.Sender);
            sqlDatabase.AddInParameter(command, "Recipient", DbType.String, mailQueue.Recipient);
            sqlDatabase.AddInParameter(command, "Subject", DbType.String, mailQueue.Subject);
            sqlDatabase.AddInParameter(command, "Body", DbType.String, mailQueue.Body);
            sqlDatabase.AddInParameter(command, "Html", DbType.Boolean, mailQueue.Html);
            sqlDatabase.AddInParameter(command, "StatusCode", DbType.Int16, Convert.ToInt16(mailQueue.Status));
            sqlDatabase.AddInParameter(command, "StatusMessage", DbType.String, mailQueue.StatusMessage);

            return Convert.ToBoolean(sqlDatabase.ExecuteNonQuery(command));
        }

        /// <summary>
        /// Returns null when no row has the given ID.
        /// </summary>
        internal static Model.MailQueue Get(int id)
        {
            Model.MailQueue mailQueue = null;

            Database sqlDatabase = DatabaseHelper.CreateDatabase();

            const string sqlCommand = @"SELECT ID, Sender, Recipient, Subject, Body, Html, Created, StatusCode, StatusMessage
FROM MailQueue
WHERE ID = @ID";

            DbCommand command = sqlDatabase.GetSqlStringCommand(sqlCommand);
            sqlDatabase.AddInParameter(command, "ID", DbType.Int32, id);

            using (IDataReader dr = sqlDatabase.ExecuteReader(command))
            {
                if (dr.Read())
                {
                    Fill(dr, ref mailQueue);
                }
            }

            return mailQueue;
        }

        /// <summary>
        /// Returns one page, newest first, together with the total row count under the same status
        /// filter.
        /// </summary>
        internal static PagedList<Model.MailQueue> Get(NotificationStatus status, int pageIndex, int pageSize)
        {
            IList<Model.MailQueue> mailQueueList = new List<Model.MailQueue>();

            Database sqlDatabase = DatabaseHelper.CreateDatabase();

            // Rows up to endRow are numbered and those after startRow are kept: pageIndex 2 with
            // pageSize 10 gives startRow 20 and endRow 30, so TOP 30 is read and rows 21 to 30 are
            // returned.
            int startRow = pageIndex * pageSize;
            int endRow = startRow + pageSize;

            int totalRowCount = 0;
            // When endRow is 0, no TOP is added and the inner query is not limited.
            string rowCount = (endRow > 0) ? " TOP " + endRow : String.Empty;
            string orderBy = "Created DESC";
            // NotificationStatus.All drops both WHERE clauses and the StatusCode parameter.
            string whereClause = (status.Equals(NotificationStatus.All)) ? String.Empty : "WHERE StatusCode = @StatusCode";

            const string sqlCommand = @"WITH PageIndex AS (
  SELECT{0} ROW_NUMBER() OVER (ORDER BY {1}) RowNumber,
            ID, Sender, Recipient, Subject, Body, Html, Created, StatusCode, StatusMessage
FROM dbo.[MailQueue]
{2}
)
SELECT ID, Sender, Recipient, Subject, Body, Html, Created, StatusCode, StatusMessage
FROM PageIndex
WHERE RowNumber > @StartRow;

SELECT COUNT(*) TotalRowCount
FROM dbo.[MailQueue]
{2}";

            DbCommand command = sqlDatabase.GetSqlStringCommand(String.Format(sqlCommand, rowCount, orderBy, whereClause));
            sqlDatabase.AddInParameter(command, "StartRow", DbType.Int32, startRow);

            if (!status.Equals(NotificationStatus.All))
                sqlDatabase.AddInParameter(command, "StatusCode", DbType.Int16, Convert.ToInt16(status));

            using (IDataReader dr = sqlDatabase.ExecuteReader(command))
            {
                Fill(dr, mailQueueList);

                // The total comes from the second result set; if no row is read there,
                // totalRowCount stays 0.
                if (dr.NextResult() && dr.Read())
                {
                    totalRowCount = dr.GetInt32(0);
                }
            }

            return new PagedList<Model.MailQueue>(mailQueueList, pageIndex, pageSize, totalRowCount);
        }

        /// <summary>
        /// A null id resets every row to status 0 with no message; otherwise only the matching row
        /// is reset.
        /// </summary>
        internal static bool ResetStatus(int? id)
        {
            const string sqlCommand = @"
UPDATE MailQueue 
SET StatusCode = 0, StatusMessage = NULL";

            Database sqlDatabase = DatabaseHelper.CreateDatabase();
            DbCommand command = sqlDatabase.GetSqlStringCommand(sqlCommand);

            if (id.HasValue)
            {
                command.CommandText += @"
WHERE ID = @ID";

                sqlDatabase.AddInParameter(command, "ID", DbType.Int32, id);
            }

            return Convert.ToBoolean(sqlDatabase.ExecuteNonQuery(command));
        }

        /// <summary>
        /// A null id deletes every row in MailQueue.
        /// </summary>
        internal static bool Remove(int? id)
        {
            const string sqlCommand = @"
DELETE FROM MailQueue";

            Database sqlDatabase = DatabaseHelper.CreateDatabase();
            DbCommand command = sqlDatabase.GetSqlStringCommand(sqlCommand);
            if (id.HasValue)
            {
                command.CommandText += @"
WHERE ID = @ID";

                sqlDatabase.AddInParameter(command, "ID", DbType.Int32, id);
            }

            return Convert.ToBoolean(sqlDatabase.ExecuteNonQuery(command));
        }

        internal static bool RemoveByStatusCode(NotificationStatus status)
        {
            const string sqlCommand = @"
DELETE FROM MailQueue 
WHERE StatusCode = @StatusCode";

            Database sqlDatabase = DatabaseHelper.CreateDatabase();
            DbCommand command = sqlDatabase.GetSqlStringCommand(sqlCommand);

            sqlDatabase.AddInParameter(command, "StatusCode", DbType.Int16, Convert.ToInt16(status));

            // Returns true when at least one row with that status was deleted.
            return Convert.ToBoolean(sqlDatabase.ExecuteNonQuery(command));
        }

        /// <summary>
        /// Builds a new MailQueue from the current row, so the reader must already be on a row.
        /// StatusMessage may be NULL and then becomes null.
        /// </summary>
        private static void Fill(IDataReader dr, ref MailQueue mailQueue)
        {
            mailQueue = new Model.MailQueue();
            mailQueue.ID = dr.GetInt32(0);
            mailQueue.Sender = dr.GetString(1);
            mailQueue.Recipient = dr.GetString(2);
            mailQueue.Subject = dr.GetString(3);
            mailQueue.Body = dr.GetString(4);
            mailQueue.Html = dr.GetBoolean(5);
            mailQueue.Created = dr.GetDateTime(6);
            mailQueue.Status = (NotificationStatus)dr.GetByte(7);
            mailQueue.StatusMessage = dr.IsDBNull(8) ? null : dr.GetString(8);
        }

        /// <summary>
        /// Reads every remaining row of the current result set, leaving the reader ready for
        /// NextResult.
        /// </summary>
        private static void Fill(IDataReader dr, IList<Model.MailQueue> list)
        {
            Model.MailQueue mailQueue = null;
            while (dr.Read())
            {
                mailQueue = new Model.MailQueue();

                Fill(dr, ref mailQueue);

                list.Add(mailQueue);
            }
        }
    }
}
