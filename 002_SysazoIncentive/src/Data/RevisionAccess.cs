/*
 * Stores versioned snapshots of content items in the Revision table and reads them back by ID, by
 * content and version number, or a page at a time for one content item. GetNextVersionNumber
 * computes one past the highest stored version of an item, while Insert writes whatever Version
 * the object already holds. Two Fill overloads map the same twelve-column order: one reads at most
 * one row, the other reads every row.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Helpers;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;
using Microsoft.Practices.EnterpriseLibrary.Data;

namespace Sysazo.Incentive.Data
{
    class RevisionAccess
    {
        /// <summary>
        /// Assigns the new identity to revision.ID and returns true; failures surface as
        /// exceptions.
        /// </summary>
        internal static bool Insert(Revision revision)
        {
            const string sqlCommand = @"INSERT INTO dbo.Revision (
  ContentID, Title, Summary, Body, MimeType, Size, Created, CreatedBy, CreatedName, Version, ChangeDescription
) VALUES (
  @ContentID, @Title, @Summary, @Body, @MimeType, @Size, @Created, @CreatedBy, @CreatedName, @Version, @ChangeDescription
);

SELECT CONVERT(int, SCOPE_IDENTITY())";

            Database sqlDatabase = DatabaseHelper.CreateDatabase();
            DbCommand command = sqlDatabase.GetSqlStringCommand(sqlCommand);

            sqlDatabase.AddInParameter(command, "ContentID", DbType.Int32, revision.ContentID);
            sqlDatabase.AddInParameter(command, "Title", DbType.String, revision.Title);
            // Summary and Body are sent as XML parameters.
            sqlDatabase.AddInParameter(command, "Summary", DbType.Xml, revision.Summary);
            sqlDatabase.AddInParameter(command, "Body", DbType.Xml, revision.Body);
            sqlDatabase.AddInParameter(command, "MimeType", DbType.String, revision.MimeType);
            // A Size with no value is sent as null, so the column gets NULL.
            sqlDatabase.AddInParameter(command, "Size", DbType.Int32, (revision.Size.HasValue ? revision.Size : null));
            sqlDatabase.AddInParameter(command, "Created", DbType.DateTime, revision.Created);
            sqlDatabase.AddInParameter(command, "CreatedBy", DbType.Int32, revision.CreatedBy);
            sqlDatabase.AddInParameter(command, "CreatedName", DbType.String, revision.CreatedName);
            sqlDatabase.AddInParameter(command, "Version", DbType.Int32, revision.Version);
            sqlDatabase.AddInParameter(command, "ChangeDescription", DbType.String, revision.ChangeDescription);

            revision.ID = (int)sqlDatabase.ExecuteScalar(command);
            return true;
        }

        /// <summary>
        /// Returns true if a row with that ID was deleted.
        /// </summary>
        internal static bool Remove(int ID)
        {
            const string sqlCommand = @"DELETE FROM dbo.Revision
WHERE ID = @ID";

            Database sqlDatabase = DatabaseHelper.CreateDatabase();

            DbCommand command = sqlDatabase.GetSqlStringCommand(sqlCommand);

            sqlDatabase.AddInParameter(command, "ID", DbType.Int32, ID);

            int rows = sqlDatabase.ExecuteNonQuery(command);
            return Convert.ToBoolean(rows);
        }

        /// <summary>
        /// Returns null when no revision has this ID.
        /// </summary>
        internal static Model.Revision Get(int ID)
        {
            Model.Revision revision = null;

            Database sqlDatabase = DatabaseHelper.CreateDatabase();

            const string sqlCommand = @"SELECT ID, ContentID, Title, Summary, Body, MimeType, Size, Created, CreatedBy, CreatedName, Version, ChangeDescription
FROM dbo.Revision
WHERE ID = @ID";

            DbCommand command = sqlDatabase.GetSqlStringCommand(sqlCommand);
            sqlDatabase.AddInParameter(command, "ID", DbType.Int32, ID);

            using (IDataReader dr = sqlDatabase.ExecuteReader(command))
            {
                Fill(dr, ref revision);
            }

            return revision;
        }

        /// <summary>
        /// Returns null when the item has no revision with this version number; if several rows
        /// match, only the first row read is used.
        /// </summary>
        internal static Model.Revision Get(int contentID, int version)
        {
            Model.Revision revision = null;

            Database sqlDatabase = DatabaseHelper.CreateDatabase();

            const string sqlCommand = @"SELECT ID, ContentID, Title, Summary, Body, MimeType, Size, Created, CreatedBy, CreatedName, Version, ChangeDescription
FROM dbo.Revision
WHERE ContentID = @ContentID
AND Version = @Version";

            DbCommand command = sqlDatabase.GetSqlStringCommand(sqlCommand);
            sqlDatabase.AddInParameter(command, "ContentID", DbType.Int32, contentID);
            sqlDatabase.AddInParameter(command, "Version", DbType.Int32, version);

            using (IDataReader dr = sqlDatabase.ExecuteReader(command))
            {
                Fill(dr, ref revision);
            }

            return revision;
        }


        internal static int GetNextVersionNumber(int ContentID)
        {
            Database sqlDatabase = DatabaseHelper.CreateDatabase();

            // ISNULL turns the empty MAX of an item with no revisions into 0, so its first version
            // is 1; stored versions 1, 2 and 5 give 6.
            const string sqlCommand = @"SELECT ISNULL(MAX(Version),0)+1
FROM dbo.Revision 
WHERE ContentID = @ContentID";

            DbCommand command = sqlDatabase.GetSqlStringCommand(sqlCommand);
            sqlDatabase.AddInParameter(command, "ContentID", DbType.Int32, ContentID);

            return (int)sqlDatabase.ExecuteScalar(command);
        }

        /// <summary>
        /// count acts as a cached total: when it is 0, the total is queried and written back into
        /// it; otherwise the given value is reused and no count query runs.
        /// </summary>
        internal static PagedList<Revision> GetRevisions(int ContentID, int pageIndex, int pageSize, ref int count)
        {
            IList<Revision> revisions = new List<Revision>();

            Database sqlDatabase = DatabaseHelper.CreateDatabase();

            // pageIndex 1 with pageSize 5 gives startRow 5 and endRow 10, so TOP 10 rows by
            // Version descending are numbered and rows 6 to 10 are returned.
            int startRow = pageIndex * pageSize;
            int endRow = startRow + pageSize;

            string rowCount = (endRow > 0) ? " TOP " + endRow : String.Empty;
            string orderBy = "Version DESC";

            const string sqlCommand = @"WITH PageIndex AS (
  SELECT{0} ROW_NUMBER() OVER (ORDER BY {1}) RowNumber, 
         ID, ContentID, Title, Summary, Body, MimeType, Size, Created, CreatedBy, CreatedName, Version, ChangeDescription
  FROM dbo.Revision
  WHERE ContentID = @ContentID
)
SELECT ID, ContentID, Title, Summary, Body, MimeType, Size, Created, CreatedBy, CreatedName, Version, ChangeDescription
FROM PageIndex
WHERE RowNumber > @StartRow;
";
            string sqlCommand2 = String.Empty;

            if (count == 0)
            {
                sqlCommand2 = @"
SELECT COUNT(*) TotalRowCount
FROM dbo.Revision
WHERE ContentID = @ContentID";
            }

            // String.Format runs over both parts joined together; only the first part has
            // placeholders.
            DbCommand command = sqlDatabase.GetSqlStringCommand(String.Format(sqlCommand + sqlCommand2, rowCount, orderBy));
            sqlDatabase.AddInParameter(command, "ContentID", DbType.Int32, ContentID);
            sqlDatabase.AddInParameter(command, "StartRow", DbType.Int32, startRow);

            using (IDataReader dr = sqlDatabase.ExecuteReader(command))
            {
                Fill(dr, revisions);

                // When the count query was left out there is no second result set, so NextResult
                // returns false and count keeps the value passed in.
                if (dr.NextResult() && dr.Read())
                {
                    count = dr.GetInt32(0);
                }
            }

            return new PagedList<Revision>(revisions.Cast<Revision>().ToList(),
                pageIndex, pageSize, count);

        }

        /// <summary>
        /// Advances the reader itself and fills revision only if a row exists, so when nothing
        /// matches, revision stays as passed in, which is null from both Get methods.
        /// </summary>
        protected static void Fill(IDataReader dr, ref Revision revision)
        {
            if (dr.Read())
            {
                revision = new Revision();

                revision.ID = dr.GetInt32(0);
                revision.ContentID = dr.GetInt32(1);
                revision.Title = dr.GetString(2);
                revision.Summary = dr.IsDBNull(3) ? null : dr.GetString(3);
                revision.Body = dr.IsDBNull(4) ? null : dr.GetString(4);
                revision.MimeType = dr.IsDBNull(5) ? null : dr.GetString(5);
                revision.Size = dr.IsDBNull(6) ? (int?)null : dr.GetInt32(6);
                revision.Created = dr.GetDateTime(7);
                revision.CreatedBy = dr.GetInt32(8);
                revision.CreatedName = dr.GetString(9);
                revision.Version = dr.GetInt32(10);
                revision.ChangeDescription = dr.IsDBNull(11) ? null : dr.GetString(11);
            }
        }

        /// <summary>
        /// Maps the columns the same way as the single-row overload, so a change to the column list
        /// must be made in both.
        /// </summary>
        protected static void Fill(IDataReader dr, IList<Revision> list)
        {
            Model.Revision r = null;
            while (dr.Read())
            {
                r = new Revision();

                r.ID = dr.GetInt32(0);
                r.ContentID = dr.GetInt32(1);
                r.Title = dr.GetString(2);
                r.Summary = dr.IsDBNull(3) ? null : dr.GetString(3);
                r.Body = dr.IsDBNull(4) ? null : dr.GetString(4);
                r.MimeType = dr.IsDBNull(5) ? null : dr.GetString(5);
                r.Size = dr.IsDBNull(6) ? (int?)null : dr.GetInt32(6);
                r.Created = dr.GetDateTime(7);
                r.CreatedBy = dr.GetInt32(8);
                r.CreatedName = dr.GetString(9);
                r.Version = dr.GetInt32(10);
                r.ChangeDescription = dr.IsDBNull(11) ? null : dr.GetString(11);

                list.Add(r);
            }
        }
    }
}
