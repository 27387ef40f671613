/*
 * Queries and maintains the Tag table, which pairs content IDs with tag names, and the Search
 * table of logged search terms. Each method creates its own Database and runs inline SQL, some of
 * it assembled from format placeholders and conditional fragments. Results map through the Fill
 * overloads, where a Tag takes Name from column 0 and Count from column 1. The tag-cloud Get reads
 * UserManager.CurrentUser to add visibility and access filters for non-admins. It can also limit
 * results to a content subtree through a recursive CTE. Search and both GetSearchTerms overloads
 * rank names or terms by how often they occur.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using Sysazo.Incentive.Model;
using Microsoft.Practices.EnterpriseLibrary.Data;
using System.Data.Common;
using Sysazo.Incentive.Helpers;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Collections;

namespace Sysazo.Incentive.Data
{
    class TagAccess
    {
        /// <summary>
        /// The command takes one of three shapes. A null contentID removes the name from all
        /// content. A contentID with a null or empty name removes every tag on that item. Both
        /// together remove a single pair. The result is true when at least one row was deleted.
        /// </summary>
        internal static bool Remove(int? contentID, string name)
        {
            Database database = DatabaseHelper.CreateDatabase();

            DbCommand command = database.GetSqlStringCommand(@"
DELETE FROM dbo.Tag");

            if (!contentID.HasValue)
            {
                // Remove name from all content
                command.CommandText = command.CommandText + @"
WHERE Name = @Name";

                database.AddInParameter(command, "Name", DbType.String, name);
            }
            else
            {
                if (string.IsNullOrEmpty(name))
                {
                    // Remove all tags from content
                    command.CommandText = command.CommandText + @"
WHERE ContentID = @ContentID";

                    database.AddInParameter(command, "ContentID", DbType.Int32, contentID);
                }
                else
                {
                    // Remove name from content
                    command.CommandText = command.CommandText + @"
WHERE ContentID = @ContentID AND Name = @Name";

                    database.AddInParameter(command, "ContentID", DbType.Int32, contentID);
                    database.AddInParameter(command, "Name", DbType.String, name);
                }
            }

            return Convert.ToBoolean(database.ExecuteNonQuery(command));
        }

        /// <summary>
        /// Returns the tag names of one content item in alphabetical order, or an empty list when
        /// it has none.
        /// </summary>
        internal static IList<string> Get(int contentID)
        {
            IList<string> items = new List<string>();

            Database database = DatabaseHelper.CreateDatabase();

            DbCommand command = database.GetSqlStringCommand(@"
SELECT Name
FROM Tag
WHERE ContentID = @ContentID
ORDER BY Name");

            database.AddInParameter(command, "ContentID", DbType.Int32, contentID);

            using (IDataReader dr = database.ExecuteReader(command))
            {
                while (dr.Read())
                {
                    items.Add(dr.GetString(0));
                }
            }

            return items;
        }

        /// <summary>
        /// Returns the IDs of the content items carrying exactly this name; the comparison is by
        /// equality, not LIKE.
        /// </summary>
        internal static IList<int> GetByTagName(string name)
        {
            IList<int> items = new List<int>();

            Database database = DatabaseHelper.CreateDatabase();

            var command = database.GetSqlStringCommand(@"
SELECT ContentID 
FROM dbo.Tag 
WHERE Name = @Name");

            database.AddInParameter(command, "Name", DbType.String, name);

            using (IDataReader dr = database.ExecuteReader(command))
            {
                Fill(dr, ref items);
            }

            return items;
        }

        /// <summary>
        /// Placeholders: {0} TOP n or a ROW_NUMBER column, {1} INTO #Tags, {2} the content source,
        /// {3} the moderation filter appended to the JOIN condition, {4} the access join, {5} the
        /// type condition, {6} the '#' prefix, and {7} the ORDER BY. Admins get empty strings for
        /// {3} and {4}, so they see all non-deleted content.
        /// </summary>
        internal static IList<Tag> Get(int? contentID, int count, TagSortOrder orderBy, ContentType type)
        {
            IList<Tag> tags = new List<Tag>();

            Database database = DatabaseHelper.CreateDatabase();

            // Non-admins see tags on content they last modified, or on content that is visible and
            // inside its optional VisibleFrom/VisibleTo window in UTC.
            string moderationFilter = UserManager.CurrentUser.IsAdmin ? "" :
                "AND (ModifiedBy = @UserID OR (Visible = 1 AND (VisibleFrom IS NULL OR VisibleFrom <= GETUTCDATE()) AND (VisibleTo IS NULL OR VisibleTo >= GETUTCDATE())))";

            // An inner join, so content with no UserAccess row granting Read to the current user
            // drops out of the count.
            string userAccessFilter = UserManager.CurrentUser.IsAdmin ? "" :
                "JOIN UserAccess ON UserAccess.ContentID = Content.ID AND UserAccess.UserID = @UserID AND UserAccess.AccessMask & @AccessMask = @AccessMask";

            // When ContentAccess returns null, no type filter is added; otherwise its condition is
            // qualified with the Content alias.
            string typeCondition = ContentAccess.GetTypeCondition(type) == null ? "" : "AND Content." + ContentAccess.GetTypeCondition(type);

            string orderByStr = (orderBy == TagSortOrder.Name) ? "Name" : "Count DESC";            

            // The Hierarchy CTE is aliased as Content, so the shared filters can reference Content
            // columns either way.
            string contentTable = contentID.HasValue ? "Hierarchy AS Content" : "dbo.Content";

            // Only create the temporary table if we are performing Name/Alphabetical ordering
            string tempTable = (contentID.HasValue && orderBy == TagSortOrder.Name) ? "INTO #Tags" : "";
            // Makes {6}Tags read #Tags when the temporary table is used, and plain Tags when the
            // CTE is used.
            string tempTablePrefix = (!string.IsNullOrEmpty(tempTable)) ? "#" : "";

            StringBuilder commandText = new StringBuilder();

            commandText.Append(@"
SELECT{0} Tag.Name, COUNT(Tag.Name) As Count
{1}
FROM dbo.Tag 
JOIN {2} ON Content.ID = Tag.ContentID {3}
{4}
WHERE Content.Deleted = 0
{5}
GROUP BY Tag.Name"); 
            
            // Alphabetical Tag List
            if (orderBy == TagSortOrder.Name)
            {                
                // Only wrap SQL with CTE if dbo.Content table is used
                if (!contentID.HasValue)
                {
                    // Without a contentID no other CTE exists, so the grouped query can become the
                    // Tags CTE that the outer SELECT reads.
                    commandText.Insert(0, @"WITH Tags AS (
");
                    commandText.Append(@"
)");
                }

                // Name order still picks tags by popularity first. For example, with count 20 and
                // 50 distinct tags, RowNumber keeps the 20 most used, and the final ORDER BY Name
                // lists them alphabetically.
                commandText.Append(@"
SELECT Name, Count 
FROM {6}Tags
WHERE RowNumber <= @Count");
            }

            // add ORDER BY last
            commandText.Append(@"
ORDER BY {7}");

            // Add HierarchyCTE to top of query if dbo.Content table is used
            if (contentID.HasValue)
            {
                // The CTE starts at @ContentID and walks down through children whose ParentId
                // matches, so tags from the item and all its descendants are counted. Because it
                // is prepended last, it sits ahead of every other fragment, and name ordering
                // stages its rows in #Tags instead of a second CTE.
                commandText.Insert(0, @"
WITH Hierarchy AS (
  SELECT Content.ID, Content.Type, Content.Deleted, Content.ModifiedBy, Content.Visible, Content.VisibleFrom, Content.VisibleTo
  FROM dbo.Content
  WHERE ID = @ContentID
  UNION ALL
  SELECT Content.ID, Content.Type, Content.Deleted, Content.ModifiedBy, Content.Visible, Content.VisibleFrom, Content.VisibleTo
  FROM dbo.Content JOIN Hierarchy ON Content.ParentId = Hierarchy.Id
)");
            }

            // Alphabetical Tag List
            if (orderBy == TagSortOrder.Name && contentID.HasValue)
            {
                // Drops the temporary table after the final SELECT, so the same session can run
                // the query again without a name clash on #Tags.
                commandText.Append(@";

DROP TABLE #Tags;");
            }            

            DbCommand command = null;

            // Popularity uses TOP count with Count DESC and needs no @Count parameter.
            if (orderBy == TagSortOrder.Popularity)
            {
                command = database.GetSqlStringCommand(
                string.Format(commandText.ToString(), " TOP " + count, tempTable, contentTable, moderationFilter, userAccessFilter, typeCondition, tempTablePrefix, orderByStr));
            }
            else // TagSortOrder.Name ... Alphabetical 
            {
                // Any order other than Popularity takes this branch, which supplies the ROW_NUMBER
                // column and the @Count that the outer SELECT filters on.
                command = database.GetSqlStringCommand(
                    string.Format(commandText.ToString(), " ROW_NUMBER() OVER (ORDER BY COUNT(Tag.Name) DESC) RowNumber, ", tempTable, contentTable, moderationFilter, userAccessFilter, typeCondition, tempTablePrefix, orderByStr));

                // Add database parameters
                database.AddInParameter(command, "Count", DbType.Int32, count);
            }  
          
            // Add database parameters            
            if (!UserManager.CurrentUser.IsAdmin)
            {
                // These parameters exist only in the non-admin filter text, so they are added only
                // for non-admins.
                database.AddInParameter(command, "UserID", DbType.Int32, UserManager.CurrentUser.ID);
                database.AddInParameter(command, "AccessMask", DbType.Byte, AccessMask.Read);
            }

            if (contentID.HasValue)
            {
                // @ContentID is referenced only by the Hierarchy CTE, which is present only when
                // contentID has a value.
                database.AddInParameter(command, "ContentID", DbType.Int32, contentID);
            }

            using (IDataReader dr = database.ExecuteReader(command))
            {
                Fill(dr, ref tags);
            }

            return tags;
        }

        /// <summary>
        /// One command is reused, and only its Name value changes for each tag. IF NOT EXISTS skips
        /// pairs already stored, so repeated names in the list or tags already on the content are
        /// not inserted twice. An empty list runs nothing, and the method still returns true.
        /// </summary>
        internal static bool Insert(int contentID, IList<string> tags)
        {
            Database database = DatabaseHelper.CreateDatabase();

            DbCommand command = database.GetSqlStringCommand(@"
IF NOT EXISTS(SELECT ContentID FROM dbo.Tag WHERE ContentID = @ContentID AND Name = @Name)
BEGIN
    INSERT INTO dbo.Tag (ContentID, Name) 
    VALUES (@ContentID, @Name)
END");

            database.AddInParameter(command, "ContentID", DbType.Int32, contentID);
            database.AddInParameter(command, "Name", DbType.String);

            foreach (string tag in tags)
            {
                database.SetParameterValue(command, "Name", tag);
                database.ExecuteNonQuery(command);
            }

            return true;
        }

        /// <summary>
        /// The DELETE runs first to drop oldName from content that already carries newName; the
        /// UPDATE could otherwise leave two identical rows for that item. Example: content 7 has
        /// "cs" and "csharp". Renaming cs to csharp deletes 7's "cs" and renames "cs" on every
        /// other item. The result is true when the batch reports any affected rows.
        /// </summary>
        internal static bool Rename(string oldName, string newName)
        {
            Database database = DatabaseHelper.CreateDatabase();

            DbCommand command = database.GetSqlStringCommand(@"
DELETE FROM Tag 
WHERE Name = @OldName 
AND ContentID IN (SELECT DISTINCT ContentID FROM Tag WHERE Name = @NewName)

UPDATE Tag 
SET Name = @NewName 
WHERE Name = @OldName
");

            database.AddInParameter(command, "NewName", DbType.String, newName);
            database.AddInParameter(command, "OldName", DbType.String, oldName);

            return Convert.ToBoolean(database.ExecuteNonQuery(command));
        }

        /// <summary>
        /// The query is wrapped in % for a substring match, so characters such as % and _ inside it
        /// keep their LIKE meaning. GROUP BY Name makes Count the number of items carrying each
        /// matching tag. Paging works as in the other paged reads; for example, pageIndex 0 and
        /// pageSize 10 give TOP 10 and RowNumber &gt; 0.
        /// </summary>
        internal static PagedList<Tag> Search(string query, int pageIndex, int pageSize)
        {
            IList<Tag> items = new List<Tag>();

            Database database = DatabaseHelper.CreateDatabase();

            int startIndex = pageIndex * pageSize;
            int endIndex = startIndex + pageSize;
            int totalRowCount = 0;

            // Specifying 'TOP' to take advantage of paging optimization
            string top = (endIndex <= 0) ? "" : " TOP " + endIndex;
            string order = "Name ASC";
            string where = "WHERE Name LIKE @Query";

            string commandText = @"WITH PageIndex AS (
  SELECT{0} ROW_NUMBER() OVER (ORDER BY {1}) RowNumber, 
            Name, COUNT(Name) AS Count
FROM dbo.[Tag]
  {2}
GROUP BY Name
)
SELECT Name, Count
FROM PageIndex
WHERE RowNumber > @StartRow;
";

            // If this is the first page,  perform second query 
            // to find the total row count
            if (totalRowCount == 0)
            {
                // The grouped rows go into #TempCounter and are then counted, so TotalRowCount is
                // the number of distinct matching names, not the number of tag rows. This also
                // runs on every call because totalRowCount is still zero.
                commandText += @"
SELECT COUNT(*) TotalRowCount
INTO #TempCounter
FROM dbo.[Tag]
{2} GROUP BY Name
SELECT COUNT(*) TotalRowCount FROM #TempCounter
DROP TABLE #TempCounter
";
            }

            commandText = string.Format(commandText, top, order, where);

            DbCommand command = database.GetSqlStringCommand(commandText);

            // Add database parameters
            database.AddInParameter(command, "StartRow", DbType.Int32, startIndex);
            database.AddInParameter(command, "Query", DbType.String, "%" + query + "%");

            using (IDataReader dr = database.ExecuteReader(command))
            {
                Fill(dr, ref items);

                // Check to see if we're fetching the first page...
                if (dr.NextResult() && dr.Read())
                {
                    // ...we are, so grab total row count from second result set
                    totalRowCount = dr.GetInt32(0);
                }
            }

            // Return results

            return new PagedList<Tag>(items, pageIndex, pageSize, totalRowCount);
        }

        /// <summary>
        /// Logs one search row per call, with the space stored as its byte value; ExecuteScalar's
        /// result is discarded.
        /// </summary>
        internal static void AddSearchTerm(string term, Space space, int? contentID)
        {
            Database database = DatabaseHelper.CreateDatabase();

            DbCommand command = database.GetSqlStringCommand(@"
INSERT INTO dbo.Search (Term, Space, ContentID) 
VALUES (@Term, @Space, @ContentID)");

            database.AddInParameter(command, "Term", DbType.String, term);
            database.AddInParameter(command, "Space", DbType.Byte, (byte)space);
            database.AddInParameter(command, "ContentID", DbType.Int32, contentID);

            database.ExecuteScalar(command);
        }

        /// <summary>
        /// Picks the count most frequent terms and returns them sorted alphabetically. The Days
        /// clause is always added, so the WHERE clause is never empty. DATEDIFF counts day
        /// boundaries in UTC, so days = 7 keeps terms logged today and on the six previous days.
        /// </summary>
        internal static IList<Tag> GetSearchTerms(Space space, int? contentID, int days, int count)
        {
            IList<Tag> items = new List<Tag>();

            Database database = DatabaseHelper.CreateDatabase();

            string commandText = @"
WITH PageIndex AS (
 SELECT ROW_NUMBER() OVER (ORDER BY COUNT(Term) DESC) RowNumber, Term, COUNT(term) AS Count
 FROM Search
 {0}  
 GROUP BY term
)
SELECT Term, Count 
FROM PageIndex
WHERE RowNumber <= @Count
ORDER BY Term";

            IList<string> where = new List<string>();

            // Limit by days
            where.Add("DATEDIFF(day, Created, getutcdate()) < @Days");

            // Limit by space
            string spaceCondition = ContentAccess.GetSpaceCondition(space);

            // A null space condition from ContentAccess leaves the search unfiltered by space.
            if (spaceCondition != null)
            {
                where.Add(spaceCondition);
            }

            // Limit by content
            if (contentID.HasValue)
            {
                where.Add("ContentID = @ContentID");
            }

            // Create sql WHERE clause
            string whereCondition = "WHERE " + string.Join("\r\nAND ", where.ToArray());

            commandText = string.Format(commandText, whereCondition);

            DbCommand command = database.GetSqlStringCommand(commandText);

            // Add database parameters

            database.AddInParameter(command, "Days", DbType.String, days);
            database.AddInParameter(command, "Count", DbType.Int32, count);

            // Limit by content
            if (contentID.HasValue)
            {
                database.AddInParameter(command, "ContentID", DbType.Int32, contentID);
            }

            using (IDataReader dr = database.ExecuteReader(command))
            {
                Fill(dr, ref items);
            }

            return items;
        }

        /// <summary>
        /// Matches terms that start with the given text, because only a trailing % is appended. The
        /// term condition is always added, so the WHERE clause is never empty. Results are the
        /// count most frequent matches, in alphabetical order.
        /// </summary>
        internal static IList<Tag> GetSearchTerms(Space space, string term, int count)
        {
            IList<Tag> items = new List<Tag>();

            Database database = DatabaseHelper.CreateDatabase();

            string commandText = @"
WITH PageIndex AS (
 SELECT ROW_NUMBER() OVER (ORDER BY COUNT(Term) DESC) RowNumber, Term, COUNT(term) AS Count
 FROM Search
 {0}  
 GROUP BY term
)
SELECT Term, Count 
FROM PageIndex
WHERE RowNumber <= @Count
ORDER BY Term";

            IList<string> where = new List<string>();

            // Limit by space
            string spaceCondition = ContentAccess.GetSpaceCondition(space);

            if (spaceCondition != null)
            {
                where.Add(spaceCondition);
            }

            // Limit by term
            where.Add("Term like @Term");

            // Create sql WHERE clause
            string whereCondition = "WHERE " + string.Join("\r\nAND ", where.ToArray());

            commandText = string.Format(commandText, whereCondition);

            DbCommand command = database.GetSqlStringCommand(commandText);

            // Add database parameters

            database.AddInParameter(command, "Count", DbType.Int32, count);
            database.AddInParameter(command, "Term", DbType.String, term + "%");

            using (IDataReader dr = database.ExecuteReader(command))
            {
                Fill(dr, ref items);
            }

            return items;
        }

        /// <summary>
        /// Replaces the referenced tag with a new one read from the current row; column 1 must be
        /// an int count.
        /// </summary>
        private static void Fill(IDataReader dr, ref Tag tag)
        {
            tag = new Tag();

            tag.Name = dr.GetString(0);
            tag.Count = dr.GetInt32(1);
        }

        /// <summary>
        /// Reads every remaining row of the current result set into the list; it is used for both
        /// Tag rows and Search term rows.
        /// </summary>
        private static void Fill(IDataReader dr, ref IList<Tag> list)
        {
            Tag tag = null;

            while (dr.Read())
            {
                tag = new Tag();
                Fill(dr, ref tag);
                list.Add(tag);
            }
        }

        /// <summary>
        /// Reads column 0 of each remaining row as an int and appends it to the list.
        /// </summary>
        private static void Fill(IDataReader dr, ref IList<int> list)
        {
            while (dr.Read())
            {
                list.Add(dr.GetInt32(0));
            }
        }

        /// <summary>
        /// Tests each named ContentType value except All against the requested flags and keeps
        /// those fully contained in type, written as numbers with the "d" format. One match gives
        /// "Type = n", several give "Type IN (a, b)", and All or no match gives null.
        /// </summary>
        private static string GetTypeCondition(ContentType type)
        {
            IList<string> where = new List<string>();

            // Limit by ContentType 
            if (type != ContentType.All)
            {
                ContentType thisType = ContentType.All;

                // Loop through each sigle type flag            
                foreach (var thisTypeName in Enum.GetNames(typeof(ContentType)))
                {
                    thisType = (ContentType)Enum.Parse(typeof(ContentType), thisTypeName);

                    // Ignore the ContentTypes.All flag
                    if (thisType != ContentType.All)
                    {
                        // Perform bitwise AND
                        if ((type & thisType) == thisType)
                        {
                            // Add to where clause
                            where.Add(thisType.ToString("d"));
                        }
                    }
                }
            }

            // Create sql WHERE clause
            if (where.Count == 1)
            {
                return "Type = " + where[0];
            }
            
            if (where.Count > 1)
            {
                return "Type IN (" + string.Join(", ", where.ToArray()) + ")";
            }

            return null;            
        }
    }
}
