/*
 * Maps users, user groups, group membership, status posts and likes between the model classes and
 * SQL Server tables, using Enterprise Library Database commands. Most methods create their own
 * Database through DatabaseHelper, build a parameterised SQL string, run it, and pass any reader
 * to one of the Fill overloads. Some strings also get a fixed sort column, row limiter or WHERE
 * text spliced in with String.Format. The Fill overloads map columns by ordinal position, so every
 * SELECT must keep its column order in step with them. Paged reads share one pattern: a ROW_NUMBER
 * CTE, a row filter, and an optional second result set carrying the total row count. Inserts write
 * the new identity back onto the object they were given.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Text;

using Microsoft.Practices.EnterpriseLibrary.Data;

using Sysazo.Incentive.Helpers;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Extensions;
using Sysazo.Incentive.Model;

namespace Sysazo.Incentive.Data
{
	/// <summary>
	/// Stateless static data-access class: nothing is cached between calls, and each call opens its
	/// own Database, so callers can use the methods in any order.
	/// </summary>
	internal class UserAccess
	{
		#region Removal

		internal static bool Remove(int ID)
		{
			// The batch deletes the user's AccessControl rows before the User row, so no access
			// entry is left pointing at a removed user.
			Database database = DatabaseHelper.CreateDatabase();
			DbCommand dbCommand = database.GetSqlStringCommand(@"DELETE FROM dbo.AccessControl
WHERE UserID = @ID

DELETE FROM dbo.[User]
WHERE ID = @ID");
			database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);
			// ExecuteNonQuery reports rows affected across the batch, and Convert.ToBoolean turns
			// any nonzero count into true and zero into false.
			int rows = database.ExecuteNonQuery(dbCommand);
			return Convert.ToBoolean(rows);
		}

		internal static bool RemoveUserGroup(int ID)
		{
			Database database = DatabaseHelper.CreateDatabase();
			// Same two-step delete as Remove, keyed on UserGroupID, so the group's access entries
			// go before the group row.
			DbCommand dbCommand = database.GetSqlStringCommand(@"DELETE FROM dbo.AccessControl
WHERE UserGroupID = @ID

DELETE FROM dbo.UserGroup
WHERE ID = @ID");
			database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);
			int rows = database.ExecuteNonQuery(dbCommand);
			return Convert.ToBoolean(rows);
		}

		internal static bool RemoveUserStatus(int? ID, int userID)
		{
			Database database = DatabaseHelper.CreateDatabase();
			DbCommand dbCommand = database.GetSqlStringCommand("DELETE FROM dbo.UserStatus");
			// A status ID takes precedence and removes that single post. With a null ID, every
			// status post of userID is deleted instead.
			if (ID.HasValue)
			{
				dbCommand.CommandText += "\r\nWHERE ID = @ID";
				database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);
			}
			else
			{
				dbCommand.CommandText += "\r\nWHERE UserID = @UserID";
				database.AddInParameter(dbCommand, "UserID", DbType.Int32, userID);
			}
			
			return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
		}

		#endregion

		#region Get

		internal static User Get(int ID)
		{
			User user = null;
			Database database = DatabaseHelper.CreateDatabase();
			// Column order must match the ordinals read in Fill(IDataReader, ref User), from ID at
			// 0 to StatusModified at 17.
			DbCommand dbCommand = database.GetSqlStringCommand(@"SELECT ID, Name, Email, DistinguishedName, NetworkGUID, NetworkUsername, Username, Password,
         Type,  Created, Modified, IsAdmin, Enabled, LastLogin, ContentID, LastSync, Status, StatusModified
FROM dbo.[User]
WHERE ID = @ID");
			database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);
			using(IDataReader dr = database.ExecuteReader(dbCommand)) {
				// Fill reads at most one row, so user stays null when no row has this ID.
				Fill(dr, ref user);
			}
			return user;
		}

		internal static UserGroup GetUserGroup(int ID)
		{
			UserGroup usergroup = null;
			Database database = DatabaseHelper.CreateDatabase();
			DbCommand dbCommand = database.GetSqlStringCommand(@"SELECT ID, Name, Email, DistinguishedName, NetworkGUID, Description,
         Type, Created, Modified 
FROM dbo.[UserGroup]
WHERE ID = @ID");
			database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);
			using (IDataReader dr = database.ExecuteReader(dbCommand)) {
				// Leaves usergroup null when the ID is not found.
				Fill(dr, ref usergroup);
			}
			return usergroup;
		}

		internal static UserGroup GetUserGroup(string networkGuid, string name)
		{
			UserGroup usergroup = null;
			Database database = DatabaseHelper.CreateDatabase();
			DbCommand dbCommand = database.GetSqlStringCommand(@"SELECT ID, Name, Email, DistinguishedName, NetworkGUID, Description,
         Type, Created, Modified 
FROM dbo.[UserGroup]");
			// A non-null networkGuid wins and name is ignored. Only when networkGuid is null is
			// the lookup done by name, and only the first matching row is mapped.
			if (networkGuid != null)
			{
				dbCommand.CommandText += " WHERE NetworkGuid = @NetworkGuid";
				database.AddInParameter(dbCommand, "NetworkGuid", DbType.String, networkGuid);
			}
			else
			{
				dbCommand.CommandText += " WHERE Name = @Name";
				database.AddInParameter(dbCommand, "Name", DbType.String, name);
			}
			using (IDataReader dr = database.ExecuteReader(dbCommand))
			{
				Fill(dr, ref usergroup);
			}
			return usergroup;
		}

		/// <summary>
		/// Returns one page of the groups that user ID belongs to, through the UserGroupUser link
		/// table, ordered by group name.
		/// </summary>
		internal static PagedList<UserGroup> GetUserGroups(int ID, int pageIndex, int pageSize, ref int count)
		{
			IList<UserGroup> list = new List<UserGroup>();
			Database database = DatabaseHelper.CreateDatabase();

			// Get the bounding of the result filter
			int startRow = pageIndex * pageSize;
			int endRow = startRow + pageSize;
			// When endRow is 0 (pageSize 0 on page 0) no TOP is added and the filter RowNumber > 0
			// returns every matching row.
			string rowLimiter = endRow > 0 ? "TOP " + endRow : "";

			// Create the sort expressions
			string usergroupSortExpression = "Name";

			string sql = @"WITH PageIndex AS (
  SELECT {0} ROW_NUMBER() OVER (ORDER BY [{1}] ASC) RowNumber,
            ID, [Name], Email, DistinguishedName, NetworkGuid,
            [Description], [Type], Created, Modified
  FROM dbo.UserGroup
  INNER JOIN dbo.UserGroupUser On dbo.UserGroupUser.UserGroupID = dbo.UserGroup.ID
  WHERE dbo.UserGroupUser.UserID = @ID
)
SELECT ID, Name, Email, DistinguishedName, NetworkGuid,
            Description, Type, Created, Modified
FROM PageIndex
WHERE RowNumber > @StartRow
ORDER BY [{1}] ASC
";

			// The total is only requested when the caller passes count as 0. A nonzero count is
			// reused as is, which saves the COUNT query on later pages. When the real total is 0,
			// the count query simply runs again on the next call.
			if(count == 0) {
				sql += @"
SELECT COUNT(*) AS TotalRowCount
FROM dbo.UserGroup
INNER JOIN dbo.UserGroupUser On dbo.UserGroupUser.UserGroupID = dbo.UserGroup.ID
WHERE dbo.UserGroupUser.UserID = @ID";
			}

			// The format arguments fill {0} with the TOP clause and {1} with the fixed sort
			// column. User values travel only as parameters.
			DbCommand dbCommand = database.GetSqlStringCommand(String.Format(sql, rowLimiter, usergroupSortExpression));
			database.AddInParameter(dbCommand, "StartRow", DbType.Int32, startRow);
			database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);

			using (IDataReader dr = database.ExecuteReader(dbCommand)) {
				// Fill consumes the whole first result set. NextResult then moves to the COUNT
				// result, which exists only when the count query was appended above.
				Fill(dr, list);

				if(dr.NextResult() && dr.Read()) {
					count = dr.GetInt32(0);
				}
			}

			return new PagedList<UserGroup>(list, pageIndex, pageSize, count);
		}

		/// <summary>
		/// Returns one page of the members of user group ID, through UserGroupUser, sorted by name.
		/// The paging and count handling match GetUserGroups.
		/// </summary>
		internal static PagedList<User> GetUsers(int ID, int pageIndex, int pageSize, ref int count)
		{
			IList<User> list = new List<User>();
			Database database = DatabaseHelper.CreateDatabase();

			// Get the bounding of the result filter
			int startRow = pageIndex * pageSize;
			int endRow = startRow + pageSize;
			string rowLimiter = endRow > 0 ? "TOP " + endRow : "";

			// Create the sort expressions
			string userSortExpression = "Name";

			// Column order matches Fill(IDataReader, IList<User>), so the 18 columns from ID to
			// StatusModified must stay in this sequence.
			string sql = @"WITH PageIndex AS (
  SELECT {0} ROW_NUMBER() OVER (ORDER BY [{1}] ASC) RowNumber,
            ID, [Name], Email, DistinguishedName, NetworkGUID, NetworkUsername, Username, [Password],
            [Type], Created, Modified, IsAdmin, [Enabled], LastLogin, ContentID, LastSync, [Status], StatusModified
  FROM [User]
  INNER JOIN dbo.UserGroupUser On dbo.UserGroupUser.UserID = [User].ID
  WHERE dbo.UserGroupUser.UserGroupID = @ID
)
SELECT ID, [Name], Email, DistinguishedName, NetworkGUID, NetworkUsername, Username, [Password],
       [Type], Created, Modified, IsAdmin, [Enabled], LastLogin, ContentID, LastSync, [Status], StatusModified
FROM PageIndex
WHERE RowNumber > @StartRow
ORDER BY [{1}] ASC
";

			if(count == 0) {
				sql += @"
SELECT COUNT(*) AS TotalRowCount
FROM [User]
INNER JOIN dbo.UserGroupUser On dbo.UserGroupUser.UserID = [User].ID
WHERE dbo.UserGroupUser.UserGroupID = @ID";
			}

			DbCommand dbCommand = database.GetSqlStringCommand(String.Format(sql, rowLimiter, userSortExpression));
			database.AddInParameter(dbCommand, "StartRow", DbType.Int32, startRow);
			database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);

			using (IDataReader dr = database.ExecuteReader(dbCommand)) {
				Fill(dr, list);

				if(dr.NextResult() && dr.Read()) {
					count = dr.GetInt32(0);
				}
			}

			return new PagedList<User>(list, pageIndex, pageSize, count);
		}

		/// <summary>
		/// Pages over all users with a caller-chosen sort.
		/// </summary>
		internal static PagedList<User> GetUsers(int pageIndex, int pageSize, ref int count, SortUserColumn sortColumn, SortDirection sortDirection)
		{
			IList<User> list = new List<User>();
			Database database = DatabaseHelper.CreateDatabase();

			// Get the bounding of the result filter
			int startRow = pageIndex * pageSize;
			int endRow = startRow + pageSize;
			string rowLimiter = endRow > 0 ? "TOP " + endRow : "";

			// Create the sort expressions
			string userSortExpression = sortColumn.ToString();
			// Any direction other than SortDirection.Ascending sorts descending.
			string userSortDirection = sortDirection.Equals(SortDirection.Ascending) ? "ASC" : "DESC";

			string sql = @"WITH PageIndex AS (
  SELECT {0} ROW_NUMBER() OVER (ORDER BY [{1}] {2}) RowNumber,
            ID, [Name], Email, DistinguishedName, NetworkGUID, NetworkUsername, Username, [Password],
            [Type], Created, Modified, IsAdmin, [Enabled], LastLogin, ContentID, LastSync, [Status], StatusModified
  FROM [User]
)
SELECT ID, [Name], Email, DistinguishedName, NetworkGUID, NetworkUsername, Username, [Password],
       [Type], Created, Modified, IsAdmin, [Enabled], LastLogin, ContentID, LastSync, [Status], StatusModified
FROM PageIndex
WHERE RowNumber > @StartRow
ORDER BY [{1}] {2}
";

			if(count == 0) {
				sql += @"
SELECT COUNT(*) AS TotalRowCount
FROM [User]";
			}

			// {2} appears in both the ROW_NUMBER ordering and the outer ORDER BY, so the page and
			// the row numbering use the same direction.
			DbCommand dbCommand = database.GetSqlStringCommand(String.Format(sql, rowLimiter, userSortExpression, userSortDirection));
			database.AddInParameter(dbCommand, "StartRow", DbType.Int32, startRow);

			using (IDataReader dr = database.ExecuteReader(dbCommand)) {
				Fill(dr, list);

				if(dr.NextResult() && dr.Read()) {
					count = dr.GetInt32(0);
				}
			}

			return new PagedList<User>(list, pageIndex, pageSize, count);
		}

		/// <summary>
		/// Reads one status post by its ID, reusing the list Fill.
		/// </summary>
		internal static UserStatus GetUserStatus(int userStatusID)
		{
			IList<UserStatus> list = new List<UserStatus>();
			Database database = DatabaseHelper.CreateDatabase();

			DbCommand dbCommand = database.GetSqlStringCommand(@"
SELECT ID, UserID, Status, Created, Likes
FROM dbo.[UserStatus]
WHERE ID = @ID");
			database.AddInParameter(dbCommand, "ID", DbType.Int32, userStatusID);

			using (IDataReader dr = database.ExecuteReader(dbCommand))
			{
				Fill(dr, list);
			}

			// An empty result means no such post, reported as null instead of an exception.
			if (list.Count <= 0)
				return null;
			return list[0];
		}

		/// <summary>
		/// Pages status posts newest first, either for one user or, with a null userID, across all
		/// users.
		/// </summary>
		internal static PagedList<UserStatus> GetUserStatus(int? userID, int pageIndex, int pageSize, ref int count)
		{
			IList<UserStatus> list = new List<UserStatus>();
			Database database = DatabaseHelper.CreateDatabase();

			// Get the bounding of the result filter
			int startRow = pageIndex * pageSize;
			int endRow = startRow + pageSize;
			string rowLimiter = endRow > 0 ? "TOP " + endRow : "";

			string sql = @"WITH PageIndex AS (
  SELECT {0} ROW_NUMBER() OVER (ORDER BY [Created] DESC) RowNumber,
            ID, UserID, Status, Created, Likes
  FROM [UserStatus]
";

			// The WHERE has to go inside the CTE before it is closed, so that row numbering only
			// counts this user's posts.
			if (userID.HasValue)
			{
				sql += @"
WHERE UserID = @UserID";
			}

			sql += @"
)
SELECT ID, UserID, Status, Created, Likes
FROM PageIndex
WHERE RowNumber > @StartRow
ORDER BY [Created] DESC
";

			if (count == 0)
			{
				sql += @"
SELECT COUNT(*) AS TotalRowCount
FROM [UserStatus]";

				// The count query gets the same user filter, so the total matches what is being
				// paged.
				if (userID.HasValue)
				{
					sql += @"
WHERE UserID = @UserID";
				}
			}

			DbCommand dbCommand = database.GetSqlStringCommand(string.Format(sql, rowLimiter));
			database.AddInParameter(dbCommand, "StartRow", DbType.Int32, startRow);
			// @UserID is added only when the SQL refers to it. Supplying it unconditionally would
			// be harmless, but leaving it out when it is referenced would make the command fail.
			if (userID.HasValue)
			{
				database.AddInParameter(dbCommand, "UserID", DbType.Int32, userID);
			}

			using (IDataReader dr = database.ExecuteReader(dbCommand))
			{
				Fill(dr, list);

				if (dr.NextResult() && dr.Read())
				{
					count = dr.GetInt32(0);
				}
			}

			return new PagedList<UserStatus>(list, pageIndex, pageSize, count);
		}
		#endregion

		#region Get secondary

		/// <summary>
		/// Maps only the first row, so if several users share a username the reader's first match
		/// is returned. Returns null when none match.
		/// </summary>
		internal static User GetByUsername(string username)
		{
			User user = null;
			Database database = DatabaseHelper.CreateDatabase();
			DbCommand dbCommand = database.GetSqlStringCommand(@"SELECT ID, Name, Email, DistinguishedName, NetworkGUID, NetworkUsername, Username, Password,
         Type,  Created, Modified, IsAdmin, Enabled, LastLogin, ContentID, LastSync, Status, StatusModified
FROM dbo.[User]
WHERE Username = @Username");
			database.AddInParameter(dbCommand, "Username", DbType.String, username);
			using(IDataReader dr = database.ExecuteReader(dbCommand)) {
				Fill(dr, ref user);
			}
			return user;
		}

		/// <summary>
		/// Same single-row lookup keyed on NetworkUsername.
		/// </summary>
		internal static User GetByNetworkUsername(string networkUsername)
		{
			User user = null;
			Database database = DatabaseHelper.CreateDatabase();
			DbCommand dbCommand = database.GetSqlStringCommand(@"SELECT ID, Name, Email, DistinguishedName, NetworkGUID, NetworkUsername, Username, Password,
         Type,  Created, Modified, IsAdmin, Enabled, LastLogin, ContentID, LastSync, Status, StatusModified
FROM dbo.[User]
WHERE NetworkUsername = @NetworkUsername");
			database.AddInParameter(dbCommand, "NetworkUsername", DbType.String, networkUsername);
			using(IDataReader dr = database.ExecuteReader(dbCommand)) {
				Fill(dr, ref user);
			}
			return user;
		}

		/// <summary>
		/// Same single-row lookup keyed on Email.
		/// </summary>
		internal static User GetByEmail(string email)
		{
			User user = null;
			Database database = DatabaseHelper.CreateDatabase();
			DbCommand dbCommand = database.GetSqlStringCommand(@"SELECT ID, Name, Email, DistinguishedName, NetworkGUID, NetworkUsername, Username, Password,
         Type,  Created, Modified, IsAdmin, Enabled, LastLogin, ContentID, LastSync, Status, StatusModified
FROM dbo.[User]
WHERE Email = @Email");
			database.AddInParameter(dbCommand, "Email", DbType.String, email);
			using(IDataReader dr = database.ExecuteReader(dbCommand)) {
				Fill(dr, ref user);
			}
			return user;
		}

		/// <summary>
		/// Finds the user whose ContentID equals the given profile content ID, or returns null.
		/// </summary>
		internal static User GetUserFromProfile(int ProfileID)
		{
			User user = null;
			Database database = DatabaseHelper.CreateDatabase();
			DbCommand dbCommand = database.GetSqlStringCommand(@"SELECT ID, Name, Email, DistinguishedName, NetworkGUID, NetworkUsername, Username, Password,
         Type,  Created, Modified, IsAdmin, Enabled, LastLogin, ContentID, LastSync, Status, StatusModified
FROM dbo.[User]
WHERE ContentID = @ContentID");
			database.AddInParameter(dbCommand, "ContentID", DbType.Int32, ProfileID);
			using (IDataReader dr = database.ExecuteReader(dbCommand))
			{
				Fill(dr, ref user);
			}
			return user;
		}

		#endregion

		#region Insert

		internal static bool Insert(User user)
		{
			Database database = DatabaseHelper.CreateDatabase();
			// Password is not part of the insert. It is written separately through SetPassword.
			// SCOPE_IDENTITY returns the identity generated by this INSERT in the same scope, and
			// CONVERT turns it into int so the cast on ExecuteScalar's result succeeds.
			DbCommand dbCommand = database.GetSqlStringCommand(@"INSERT INTO dbo.[User] (
  Name, Email, DistinguishedName, NetworkGUID, NetworkUsername, Username, 
  Type,  Created, Modified, IsAdmin, Enabled, LastLogin, ContentID, LastSync, Status, StatusModified
) VALUES (
  @Name, @Email, @DistinguishedName, @NetworkGUID, @NetworkUsername, @Username,
  @Type, @Created, @Modified, @IsAdmin, @Enabled, @LastLogin, @ContentID, @LastSync, @Status, @StatusModified
);

SELECT CONVERT(int, SCOPE_IDENTITY())");
			database.AddInParameter(dbCommand, "Name", DbType.String, user.Name);
			database.AddInParameter(dbCommand, "Email", DbType.String, user.Email);
			database.AddInParameter(dbCommand, "DistinguishedName", DbType.String, user.DistinguishedName);
			database.AddInParameter(dbCommand, "NetworkGUID", DbType.String, user.NetworkGuid);
			database.AddInParameter(dbCommand, "NetworkUsername", DbType.String, user.NetworkUsername);
			database.AddInParameter(dbCommand, "Username", DbType.String, user.Username);
			database.AddInParameter(dbCommand, "Type", DbType.Byte, user.AuthenticationType);
			database.AddInParameter(dbCommand, "Created", DbType.DateTime, user.Created);
			database.AddInParameter(dbCommand, "Modified", DbType.DateTime, user.Modified);
			database.AddInParameter(dbCommand, "IsAdmin", DbType.Boolean, user.IsAdmin);
			database.AddInParameter(dbCommand, "Enabled", DbType.Boolean, user.Enabled);
			database.AddInParameter(dbCommand, "LastLogin", DbType.DateTime, user.LastLogin);
			database.AddInParameter(dbCommand, "ContentID", DbType.Int32, user.ContentID);
			database.AddInParameter(dbCommand, "LastSync", DbType.DateTime, user.LastSync);
			// Status goes through the TrimLength extension with a limit of 2000 before it is
			// stored. Update applies the same limit.
			database.AddInParameter(dbCommand, "Status", DbType.String, user.Status.TrimLength(2000));
			database.AddInParameter(dbCommand, "StatusModified", DbType.DateTime, user.StatusModified);
			// The new identity is written back onto the passed object. Any database error surfaces
			// as an exception, so the method returns true whenever it completes.
			user.ID = (int)database.ExecuteScalar(dbCommand);
			return true;
		}

		internal static bool Insert(UserStatus userStatus)
		{
			Database database = DatabaseHelper.CreateDatabase();
			// One batch both stamps the User row's current Status and StatusModified and appends a
			// history row. The same @Created value is used for both, so the timestamps agree.
			DbCommand dbCommand = database.GetSqlStringCommand(@"UPDATE dbo.[User]
SET Status = @Status,
StatusModified = @Created
WHERE ID = @UserID

INSERT INTO dbo.[UserStatus] (
  UserID, Status, Created
) VALUES (
  @UserID, @Status, @Created
);

SELECT CONVERT(int, SCOPE_IDENTITY())");
			database.AddInParameter(dbCommand, "UserID", DbType.Int32, userStatus.UserID);
			// The creation time comes from the application's UTC clock and is not copied onto
			// userStatus. Only ID is set on the object.
			database.AddInParameter(dbCommand, "Created", DbType.DateTime, DateTime.UtcNow);
			database.AddInParameter(dbCommand, "Status", DbType.String, userStatus.Status);
			userStatus.ID = (int)database.ExecuteScalar(dbCommand);
			return true;
		}

		internal static bool InsertUserGroup(UserGroup usergroup)
		{
			Database database = DatabaseHelper.CreateDatabase();
			// Created and Modified both take the current UTC time at insert, whatever values the
			// object already holds.
			DbCommand dbCommand = database.GetSqlStringCommand(@"INSERT INTO dbo.UserGroup (
  Name, Email, DistinguishedName, NetworkGUID, Description, 
  Type, Created, Modified
) VALUES (
  @Name, @Email, @DistinguishedName, @NetworkGUID, @Description,
  @Type, @Created, @Modified
);

SELECT CONVERT(int, SCOPE_IDENTITY())");
			database.AddInParameter(dbCommand, "Name", DbType.String, usergroup.Name);
			database.AddInParameter(dbCommand, "Email", DbType.String, usergroup.Email);
			database.AddInParameter(dbCommand, "DistinguishedName", DbType.String, usergroup.DistinguishedName);
			database.AddInParameter(dbCommand, "NetworkGUID", DbType.String, usergroup.NetworkGuid);
			database.AddInParameter(dbCommand, "Description", DbType.String, usergroup.Description);
			database.AddInParameter(dbCommand, "Type", DbType.Byte, usergroup.AuthenticationType);
			database.AddInParameter(dbCommand, "Created", DbType.DateTime, DateTime.UtcNow);
			database.AddInParameter(dbCommand, "Modified", DbType.DateTime, DateTime.UtcNow);
			usergroup.ID = (int)database.ExecuteScalar(dbCommand);

			return true;
		}

		#endregion

		#region search, update

		internal static PagedList<User> Search(string query, int pageIndex, int pageSize, ref int count, bool? enabled)
		{
			IList<User> list = new List<User>();
			Database database = DatabaseHelper.CreateDatabase();

			// Get the bounding of the result filter
			int startRow = pageIndex * pageSize;
			int endRow = startRow + pageSize;
			string rowLimiter = endRow > 0 ? " TOP " + endRow : "";

			// Create the sort expressions
			string sortExpression = "Name";

			// The row with ID -1 is excluded from every search result.
			string whereExpression = string.IsNullOrEmpty(query) ? "WHERE ID <> -1" : "WHERE (Username like @Query OR Name like @Query OR Email like @Query) AND ID <> -1";
			if (enabled != null)
			{
				if (string.IsNullOrEmpty(query))
					whereExpression = "WHERE ID <> -1 AND ";
				else
					whereExpression += " AND ";
				// bool.GetHashCode yields 1 for true and 0 for false, so the literal compares the
				// bit column to 1 or 0.
				whereExpression += String.Format("Enabled = {0}", enabled.Value.GetHashCode());
			}

			string sql = @"WITH PageIndex AS (
  SELECT{0} ROW_NUMBER() OVER (ORDER BY {1}) RowNumber, 
            ID, Name, Email, DistinguishedName, NetworkGUID, NetworkUsername, Username, Password,
            Type, Created, Modified, IsAdmin, Enabled, LastLogin, ContentID, LastSync, Status, StatusModified
  FROM dbo.[User]
  {2}
)
SELECT ID, Name, Email, DistinguishedName, NetworkGUID, NetworkUsername, Username, Password,
       Type, Created, Modified, IsAdmin, Enabled, LastLogin, ContentID, LastSync, Status, StatusModified
FROM PageIndex
WHERE RowNumber > @StartRow;
";

			if(count == 0) {
				// The count query reuses the same {2} WHERE text as the page query, so the total
				// counts exactly the rows being paged.
				sql += @"
SELECT COUNT(*) TotalRowCount
FROM dbo.[User]
{2}";  // Make sure the WHERE clause is set properly
			}

			DbCommand dbCommand = database.GetSqlStringCommand(string.Format(sql, rowLimiter, sortExpression, whereExpression));
			database.AddInParameter(dbCommand, "StartRow", DbType.Int32, startRow);
			if(!string.IsNullOrEmpty(query)) {
				// Wrapping the query in % makes the LIKE match the text anywhere in the column.
				database.AddInParameter(dbCommand, "Query", DbType.String, "%" + query + "%");
			}

			using (IDataReader dr = database.ExecuteReader(dbCommand))
			{
				Fill(dr, list);

				if (dr.NextResult() && dr.Read())
				{
					count = dr.GetInt32(0);
				}
			}

			return new PagedList<User>(list, pageIndex, pageSize, count);
		}

		/// <summary>
		/// Convenience overload that searches without filtering on Enabled.
		/// </summary>
		internal static PagedList<User> Search(string query, int pageIndex, int pageSize, ref int count)
		{
			return Search(query, pageIndex, pageSize, ref count, null);
		}

		/// <summary>
		/// Ranks users by how many non-deleted content items they created (RawEditor) or how many
		/// revisions they made (any other ChangeItemType), most first and then by name. Each entry
		/// is an "ID,Name,Counter" string.
		/// </summary>
		internal static PagedList<string> GetUserRank(ChangeItemType changeItem, ContentType contentType, int pageIndex, int pageSize, ref int count)
		{
			IList<string> list = new List<string>();

			// ContentType.None returns an empty page with the caller's count unchanged, without
			// touching the database.
			if (contentType == ContentType.None)
				return new PagedList<string>(list, pageIndex, pageSize, count);

			Database database = DatabaseHelper.CreateDatabase();

			// Get the bounding of the result filter
			int startRow = pageIndex * pageSize;
			int endRow = startRow + pageSize;
			string rowLimiter = endRow > 0 ? " TOP " + endRow : "";

			string sql;
			string typeCondition = "";

			if (changeItem == ChangeItemType.RawEditor)
			{
				// The CTE columns come out as RowNumber, Name, Counter, ID. Fill(IDataReader,
				// IList<string>) relies on those ordinals, 1 to 3.
				sql = @"
WITH PageIndex AS 
(
    SELECT{0} ROW_NUMBER() OVER (ORDER BY Count(U.ID) DESC, U.Name) RowNumber, U.Name, Count(U.ID) AS Counter, U.ID 
    FROM [User] U
    INNER JOIN Content C ON C.CreatedBy = U.ID
    WHERE C.Deleted = 0
    {1}
    GROUP BY U.ID, U.Name
)
SELECT * FROM PageIndex
WHERE RowNumber > @StartRow
";

				if (count == 0)
				{
					sql += @"    
SELECT COUNT(DISTINCT U.id) 
FROM [User] U
INNER JOIN Content C ON C.CreatedBy = U.ID
{1}
";
				}
			}
			else
			{
				sql = @"
WITH PageIndex AS 
(
    SELECT{0} ROW_NUMBER() OVER (ORDER BY Count(U.ID) DESC, U.Name) RowNumber, U.Name, Count(U.ID) AS Counter, U.ID
    FROM [User] U
    INNER JOIN Revision R ON R.CreatedBy = U.ID
    LEFT JOIN Content C ON C.ID = R.ContentID
    WHERE C.Deleted = 0
    {1}
    GROUP BY U.ID, U.Name

)
SELECT * FROM PageIndex
WHERE RowNumber > @StartRow
";

				if (count == 0)
				{
					sql += @"
SELECT COUNT(DISTINCT U.id) 
FROM [User] U
INNER JOIN Revision R ON R.CreatedBy = U.ID
LEFT JOIN Content C ON C.ID = R.ContentID
{1}
";
				}
			}


			// ContentType.All adds no type filter. Any other value restricts Content.Type to the
			// flags that GetTypeCondition finds in contentType.
			if (contentType != ContentType.All)
			{
				typeCondition = "AND C." + GetTypeCondition(contentType);
			}

			// {1} is placed after "WHERE C.Deleted = 0" in the page query, which is why
			// typeCondition starts with AND.
			DbCommand dbCommand = database.GetSqlStringCommand(string.Format(sql, rowLimiter, typeCondition));
			database.AddInParameter(dbCommand, "StartRow", DbType.Int32, startRow);

			using (IDataReader dr = database.ExecuteReader(dbCommand))
			{
				Fill(dr, list);

				if (dr.NextResult() && dr.Read())
				{
					count = dr.GetInt32(0);
				}
			}

			return new PagedList<string>(list, pageIndex, pageSize, count);
		}

		/// <summary>
		/// Pages user groups whose name or email contains query, ordered by name. An empty query
		/// lists all groups.
		/// </summary>
		internal static PagedList<UserGroup> SearchUserGroups(string query, int pageIndex, int pageSize, ref int count)
		{
			IList<UserGroup> list = new List<UserGroup>();
			Database database = DatabaseHelper.CreateDatabase();

			// Get the bounding of the result filter
			int startRow = pageIndex * pageSize;
			int endRow = startRow + pageSize;
			string rowLimiter = endRow > 0 ? " TOP " + endRow : "";

			// Create the sort expressions
			string sortExpression = "Name";

			string whereExpression = string.IsNullOrEmpty(query) ? "" : "WHERE (Name like @Query OR Email like @Query)";

			string sql = @"WITH PageIndex AS (
  SELECT{0} ROW_NUMBER() OVER (ORDER BY {1}) RowNumber, 
            ID, Name, Email, DistinguishedName, NetworkGUID, Description,
            Type, Created, Modified
FROM dbo.[UserGroup]
  {2}
)
SELECT ID, Name, Email, DistinguishedName, NetworkGUID, Description,
       Type, Created, Modified
FROM PageIndex
WHERE RowNumber > @StartRow;
";

			if(count == 0) {
				sql += @"
SELECT COUNT(*) TotalRowCount
FROM dbo.[UserGroup]
{2}";
			}

			DbCommand dbCommand = database.GetSqlStringCommand(String.Format(sql, rowLimiter, sortExpression, whereExpression));
			database.AddInParameter(dbCommand, "StartRow", DbType.Int32, startRow);
			if(!string.IsNullOrEmpty(query)) {
				database.AddInParameter(dbCommand, "Query", DbType.String, "%" + query + "%");
			}

			using (IDataReader dr = database.ExecuteReader(dbCommand)) {
				Fill(dr, list);

				if(dr.NextResult() && dr.Read()) {
					count = dr.GetInt32(0);
				}
			}

			return new PagedList<UserGroup>(list, pageIndex, pageSize, count);
		}

		/// <summary>
		/// Searches users and groups together into one name-sorted page. Each row is tagged with an
		/// AccessType byte so Fill can tell which class to create.
		/// </summary>
		internal static PagedList<IUserOrGroup> SearchUsersAndGroups(string query, int pageIndex, int pageSize, ref int count)
		{
			IList<IUserOrGroup> list = new List<IUserOrGroup>();
			Database database = DatabaseHelper.CreateDatabase();

			// Get the bounding of the result filter
			int startRow = pageIndex * pageSize;
			int endRow = startRow + pageSize;
			// Unlike the other paged queries, this page is cut with an inclusive BETWEEN over the
			// temp table's RowNumber, so no TOP is used. With endRow 0 the filter is omitted and
			// every row is returned.
			string rowLimiter = endRow > 0 ? "WHERE RowNumber BETWEEN @StartRow AND @EndRow" : "";

			// Create the sort expressions
			string sortExpression = "Name";

			string userWhereExpression = string.IsNullOrEmpty(query) ? "" : "WHERE (Username like @Query OR Name like @Query OR Email like @Query)";
			string usergroupWhereExpression = string.IsNullOrEmpty(query) ? "" : "WHERE (Name like @Query OR Email like @Query)";

			// UNION drops rows that are identical across all columns. The rows are then numbered
			// into the session temp table #UserAndGroupSearch, so that both the page and the count
			// read the same numbered set.
			string sql = @"WITH PageIndex AS (
  SELECT ID, Name, Email, DistinguishedName, NetworkGUID, Type, Created, Modified, {0} AS AccessType
  FROM dbo.[User]
  {1}
  UNION
  SELECT ID, Name, Email, DistinguishedName, NetworkGUID, Type, Created, Modified, {2} AS AccessType
  FROM dbo.[UserGroup]
  {3}  
)
SELECT ROW_NUMBER() OVER (ORDER BY {4}) RowNumber, ID, Name, Email, DistinguishedName, NetworkGUID, Type, Created, Modified, AccessType
INTO dbo.#UserAndGroupSearch
FROM PageIndex;

SELECT ID, Name, Email, DistinguishedName, NetworkGUID, Type, Created, Modified, CAST(AccessType AS tinyint) AccessType
FROM dbo.#UserAndGroupSearch
{5}
";

			// When no count is requested, the reader's next result is absent and count keeps the
			// caller's value.
			if(count == 0) {
				sql += @"
SELECT COUNT(*) TotalRowCount
FROM dbo.#UserAndGroupSearch;
";
			}

			// The temp table is dropped at the end of the same batch, so a repeated call on the
			// same session can create it again.
			sql += @"
DROP TABLE #UserAndGroupSearch";

			// The AccessType values are written into the SQL as byte literals. CAST back to
			// tinyint makes column 8 readable with GetByte in Fill.
			DbCommand dbCommand = database.GetSqlStringCommand(String.Format(sql, (byte)AccessType.User, userWhereExpression, (byte)AccessType.UserGroup, usergroupWhereExpression, sortExpression, rowLimiter));
			// BETWEEN is inclusive, so StartRow is startRow + 1. Example: pageIndex 1 and pageSize
			// 10 give rows 11 to 20.
			database.AddInParameter(dbCommand, "StartRow", DbType.Int32, startRow + 1);
			database.AddInParameter(dbCommand, "EndRow", DbType.Int32, endRow);
			if(!string.IsNullOrEmpty(query)) {
				database.AddInParameter(dbCommand, "Query", DbType.String, "%" + query + "%");
			}

			using (IDataReader dr = database.ExecuteReader(dbCommand)) {
				Fill(dr, list);

				if(dr.NextResult() && dr.Read()) {
					count = dr.GetInt32(0);
				}
			}

			return new PagedList<IUserOrGroup>(list, pageIndex, pageSize, count);
		}

		internal static bool Update(User user)
		{
			Database database = DatabaseHelper.CreateDatabase();
			// Every column except Password is overwritten from the object, so the caller must pass
			// a fully loaded user. Password changes go through SetPassword.
			DbCommand dbCommand = database.GetSqlStringCommand(@"UPDATE dbo.[User] SET 
  Name = @Name, Email = @Email, DistinguishedName = @DistinguishedName, NetworkGUID = @NetworkGUID, NetworkUsername = @NetworkUsername, 
  Username = @Username, Type = @Type, Created = @Created, Modified = @Modified, IsAdmin = @IsAdmin, 
  Enabled = @Enabled, LastLogin = @LastLogin, ContentID = @ContentID, LastSync = @LastSync, Status = @Status, StatusModified = @StatusModified
WHERE ID = @ID");
			database.AddInParameter(dbCommand, "Name", DbType.String, user.Name);
			database.AddInParameter(dbCommand, "Email", DbType.String, user.Email);
			database.AddInParameter(dbCommand, "DistinguishedName", DbType.String, user.DistinguishedName);
			database.AddInParameter(dbCommand, "NetworkGUID", DbType.String, user.NetworkGuid);
			database.AddInParameter(dbCommand, "NetworkUsername", DbType.String, user.NetworkUsername);
			database.AddInParameter(dbCommand, "Username", DbType.String, user.Username);
			database.AddInParameter(dbCommand, "Type", DbType.Byte, user.AuthenticationType);
			database.AddInParameter(dbCommand, "Created", DbType.DateTime, user.Created);
			// Modified is always set to the current UTC time, not taken from the object.
			database.AddInParameter(dbCommand, "Modified", DbType.DateTime, DateTime.UtcNow);
			database.AddInParameter(dbCommand, "IsAdmin", DbType.Boolean, user.IsAdmin);
			database.AddInParameter(dbCommand, "Enabled", DbType.Boolean, user.Enabled);
			database.AddInParameter(dbCommand, "LastLogin", DbType.DateTime, user.LastLogin);
			database.AddInParameter(dbCommand, "ContentID", DbType.Int32, user.ContentID);
			database.AddInParameter(dbCommand, "LastSync", DbType.DateTime, user.LastSync);
			database.AddInParameter(dbCommand, "Status", DbType.String, user.Status.TrimLength(2000));
			database.AddInParameter(dbCommand, "StatusModified", DbType.DateTime, user.StatusModified);
			database.AddInParameter(dbCommand, "ID", DbType.Int32, user.ID);
			// True only when a row with user.ID exists.
			return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
		}

		internal static bool Update(UserStatus userStatus)
		{
			Database database = DatabaseHelper.CreateDatabase();
			// Only Status and UserID are written. Created and the Likes counter stay as stored,
			// and a changed UserID moves the post to another user.
			DbCommand dbCommand = database.GetSqlStringCommand(@"UPDATE dbo.[UserStatus] SET 
  Status = @Status, 
  UserID = @UserID
WHERE ID = @ID");
			database.AddInParameter(dbCommand, "ID", DbType.Int32, userStatus.ID);
			database.AddInParameter(dbCommand, "UserID", DbType.Int32, userStatus.UserID);
			database.AddInParameter(dbCommand, "Status", DbType.String, userStatus.Status);
			return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
		}

		/// <summary>
		/// Collects the IDs of status posts this user has liked. Like rows with a null UserStatusID
		/// are skipped, and the set makes membership checks cheap.
		/// </summary>
		internal static HashSet<int> GetLikes(int userID)
		{
			HashSet<int> list = new HashSet<int>();
			Database database = DatabaseHelper.CreateDatabase();

			DbCommand dbCommand = database.GetSqlStringCommand(@"
SELECT UserStatusID 
FROM dbo.[Like] 
WHERE UserID = @UserID 
AND UserStatusID IS NOT NULL");
			database.AddInParameter(dbCommand, "UserID", DbType.Int32, userID);

			using (IDataReader reader = database.ExecuteReader(dbCommand))
			{
				while (reader.Read())
				{
					list.Add(reader.GetInt32(0));
				}
			}

			return list;
		}

		internal static void SetLike(int userStatusID, int userID, bool like)
		{
			Database database = DatabaseHelper.CreateDatabase();

			DbCommand dbCommand; 

			// Liking is idempotent: the IF NOT EXISTS guard keeps a second like by the same user
			// from adding a second row.
			if (like)
			{
				dbCommand = database.GetSqlStringCommand(@"
IF NOT EXISTS(SELECT * FROM dbo.[Like] WHERE UserID = @UserID AND UserStatusID = @UserStatusID)
  INSERT INTO dbo.[Like] (UserID, UserStatusID) VALUES (@UserID, @UserStatusID);
");
			}
			else
			{
				dbCommand = database.GetSqlStringCommand(@"
DELETE FROM dbo.[Like] 
WHERE UserID = @UserID
AND UserStatusID = @UserStatusID;
");
			}

			// After the insert or delete, the counter is recomputed from the Like rows instead of
			// being incremented. UserStatus.Likes therefore always equals the rows present, even
			// when the like was a duplicate or the unlike matched nothing.
			dbCommand.CommandText += @"
DECLARE @Likes int;

SELECT @Likes = COUNT(*) 
FROM dbo.[Like]
WHERE UserStatusID = @UserStatusID;

UPDATE dbo.UserStatus
SET	Likes = @Likes
WHERE ID = @UserStatusID";

			database.AddInParameter(dbCommand, "UserID", DbType.Int32, userID);
			database.AddInParameter(dbCommand, "UserStatusID", DbType.Int32, userStatusID);

			database.ExecuteNonQuery(dbCommand);
		}

		internal static bool UpdateUserGroup(UserGroup usergroup)
		{
			Database database = DatabaseHelper.CreateDatabase();
			// Created is written back from the object, so a group with an unset Created would
			// overwrite the stored value.
			DbCommand dbCommand = database.GetSqlStringCommand(@"UPDATE dbo.UserGroup SET 
  Name = @Name, Email = @Email, DistinguishedName = @DistinguishedName, NetworkGUID = @NetworkGUID, 
  Description = @Description, Type = @Type, Created = @Created, Modified = @Modified
WHERE ID = @ID");
			database.AddInParameter(dbCommand, "Name", DbType.String, usergroup.Name);
			database.AddInParameter(dbCommand, "Email", DbType.String, usergroup.Email);
			database.AddInParameter(dbCommand, "DistinguishedName", DbType.String, usergroup.DistinguishedName);
			database.AddInParameter(dbCommand, "NetworkGUID", DbType.String, usergroup.NetworkGuid);
			database.AddInParameter(dbCommand, "Description", DbType.String, usergroup.Description);
			database.AddInParameter(dbCommand, "Type", DbType.Byte, usergroup.AuthenticationType);
			database.AddInParameter(dbCommand, "Created", DbType.DateTime, usergroup.Created);
			// Modified takes the current UTC time on every update.
			database.AddInParameter(dbCommand, "Modified", DbType.DateTime, DateTime.UtcNow);
			database.AddInParameter(dbCommand, "ID", DbType.Int32, usergroup.ID);
			return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
		}

		internal static bool UpdateLastLogin(int ID)
		{
			Database database = DatabaseHelper.CreateDatabase();
			// GETUTCDATE uses the database server's clock, whereas the inserts and updates above
			// take time from the application's clock.
			DbCommand dbCommand = database.GetSqlStringCommand(@"UPDATE dbo.[User] 
SET LastLogin = GETUTCDATE()
WHERE ID = @ID");
			database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);
			return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
		}

		#endregion

		#region Access, password

		/// <summary>
		/// Removes every membership row of one user or one group. AccessType.UserGroup selects the
		/// UserGroupID column, and any other value selects UserID.
		/// </summary>
		internal static bool RemoveUserGroupUser(int ID, AccessType type)
		{
			Database database = DatabaseHelper.CreateDatabase();
			string colname = type.Equals(AccessType.UserGroup) ? "UserGroupID" : "UserID";

			const string sql = @"DELETE FROM dbo.UserGroupUser
WHERE {0} = @ID";

			// Only one of two fixed column names is spliced into the SQL. The ID itself stays a
			// parameter.
			DbCommand dbCommand = database.GetSqlStringCommand(String.Format(sql, colname));

			database.AddInParameter(dbCommand, "ID", DbType.Int32, ID);
			return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
		}

		/// <summary>
		/// Stores the given hash string unchanged. This method is the only one here that writes the
		/// Password column.
		/// </summary>
		internal static bool SetPassword(int userID, string hash)
		{
			Database database = DatabaseHelper.CreateDatabase();
			DbCommand dbCommand = database.GetSqlStringCommand(@"UPDATE dbo.[User] 
SET Password = @Password
WHERE ID = @ID");
			database.AddInParameter(dbCommand, "Password", DbType.String, hash);
			database.AddInParameter(dbCommand, "ID", DbType.Int32, userID);
			return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
		}

		/// <summary>
		/// Adds one membership row. No existence check is made, so calling it twice for the same
		/// pair runs the INSERT twice.
		/// </summary>
		internal static bool InsertUserGroupForUser(int UserID, int UserGroupID)
		{
			Database database = DatabaseHelper.CreateDatabase();
			DbCommand dbCommand = database.GetSqlStringCommand(@"INSERT INTO dbo.UserGroupUser (UserID, UserGroupID) 
VALUES (@UserID, @UserGroupID)");
			database.AddInParameter(dbCommand, "UserID", DbType.Int32, UserID);
			database.AddInParameter(dbCommand, "UserGroupID", DbType.Int32, UserGroupID);
			return Convert.ToBoolean(database.ExecuteNonQuery(dbCommand));
		}

		#endregion

		#region Data Reader Fill Methods

		/// <summary>
		/// Maps the first row only. If the reader is empty, user keeps the value passed in, which
		/// the callers set to null. Name, Username, Type, Created, Modified, IsAdmin, Enabled and
		/// StatusModified are read without DBNull checks, so those columns must hold values.
		/// </summary>
		protected static void Fill(IDataReader dr, ref User user)
		{
			if (dr.Read()) {
				user = new User();
				user.ID = dr.GetInt32(0);
				user.Name = dr.GetString(1);
				user.Email = (dr.IsDBNull(2)) ? null : dr.GetString(2);
				user.DistinguishedName = (dr.IsDBNull(3)) ? null : dr.GetString(3);
				user.NetworkGuid = (dr.IsDBNull(4) ? null : dr.GetString(4));
				user.NetworkUsername = (dr.IsDBNull(5) ? null : dr.GetString(5));
				user.Username = dr.GetString(6);
				user.password = (dr.IsDBNull(7) ? null : dr.GetString(7));
				// Type is stored as a tinyint and cast straight to AuthenticationType, matching
				// the DbType.Byte used when writing.
				user.AuthenticationType = (AuthenticationType)dr.GetByte(8);
				user.Created = dr.GetDateTime(9);
				user.Modified = dr.GetDateTime(10);
				user.IsAdmin = dr.GetBoolean(11);
				user.Enabled = dr.GetBoolean(12);
				user.LastLogin = (dr.IsDBNull(13)) ? (DateTime?)null : dr.GetDateTime(13);
				user.ContentID = (dr.IsDBNull(14)) ? (int?)null : dr.GetInt32(14);
				user.LastSync = (dr.IsDBNull(15)) ? (DateTime?)null : dr.GetDateTime(15);
				user.Status = dr.IsDBNull(16) ? null : dr.GetString(16);
				user.StatusModified = dr.GetDateTime(17);
			}
		}

		/// <summary>
		/// Single-row group mapping with the column order Description at 5, Type at 6, Created at 7
		/// and Modified at 8.
		/// </summary>
		protected static void Fill(IDataReader dr, ref UserGroup usergroup)
		{
			if (dr.Read()) {
				usergroup = new UserGroup();
				usergroup.ID = dr.GetInt32(0);
				usergroup.Name = dr.GetString(1);
				usergroup.Email = (dr.IsDBNull(2)) ? null : dr.GetString(2);
				usergroup.DistinguishedName = (dr.IsDBNull(3)) ? null : dr.GetString(3);
				usergroup.NetworkGuid = (dr.IsDBNull(4) ? null : dr.GetString(4));
				usergroup.Description = (dr.IsDBNull(5) ? null : dr.GetString(5));
				usergroup.AuthenticationType = (AuthenticationType)dr.GetByte(6);
				usergroup.Created = dr.GetDateTime(7);
				usergroup.Modified = dr.GetDateTime(8);
			}
		}

		/// <summary>
		/// Appends one User per row to the caller's list. A new instance is created on every
		/// iteration, so list entries never share an object.
		/// </summary>
		internal static void Fill(IDataReader dr, IList<User> list)
		{
			User user = null;
			while (dr.Read()) {
				user = new User();
				user.ID = dr.GetInt32(0);
				user.Name = dr.GetString(1);
				user.Email = (dr.IsDBNull(2)) ? null : dr.GetString(2);
				user.DistinguishedName = (dr.IsDBNull(3)) ? null : dr.GetString(3);
				user.NetworkGuid = (dr.IsDBNull(4) ? null : dr.GetString(4));
				user.NetworkUsername = (dr.IsDBNull(5) ? null : dr.GetString(5));
				user.Username = dr.GetString(6);
				user.password = (dr.IsDBNull(7) ? null : dr.GetString(7));
				user.AuthenticationType = (AuthenticationType)dr.GetByte(8);
				user.Created = dr.GetDateTime(9);
				user.Modified = dr.GetDateTime(10);
				user.IsAdmin = dr.GetBoolean(11);
				user.Enabled = dr.GetBoolean(12);
				user.LastLogin = (dr.IsDBNull(13)) ? (DateTime?)null : dr.GetDateTime(13);
				user.ContentID = (dr.IsDBNull(14)) ? (int?)null : dr.GetInt32(14);
				user.LastSync = (dr.IsDBNull(15)) ? (DateTime?)null : dr.GetDateTime(15);
				user.Status = dr.IsDBNull(16) ? null : dr.GetString(16);
				user.StatusModified = dr.GetDateTime(17);
				list.Add(user);
			}
		}

		/// <summary>
		/// Likes at ordinal 4 is read without a DBNull check, so every selected UserStatus row must
		/// have a Likes value.
		/// </summary>
		internal static void Fill(IDataReader dr, IList<UserStatus> list)
		{
			UserStatus userStatus = null;

			while (dr.Read())
			{
				userStatus = new UserStatus();
				userStatus.ID = dr.GetInt32(0);
				userStatus.UserID = dr.GetInt32(1);
				userStatus.Status = dr.IsDBNull(2) ? null : dr.GetString(2);
				userStatus.Created = dr.GetDateTime(3);
				userStatus.Likes = dr.GetInt32(4);
				list.Add(userStatus);
			}
		}

		/// <summary>
		/// Same ordinals as the single-group Fill, applied to every row.
		/// </summary>
		protected static void Fill(IDataReader dr, IList<UserGroup> list)
		{
			UserGroup usergroup = null;
			while (dr.Read()) {
				usergroup = new UserGroup();
				usergroup.ID = dr.GetInt32(0);
				usergroup.Name = dr.GetString(1);
				usergroup.Email = (dr.IsDBNull(2)) ? null : dr.GetString(2);
				usergroup.DistinguishedName = (dr.IsDBNull(3)) ? null : dr.GetString(3);
				usergroup.NetworkGuid = (dr.IsDBNull(4) ? null : dr.GetString(4));
				usergroup.Description = (dr.IsDBNull(5) ? null : dr.GetString(5));
				usergroup.AuthenticationType = (AuthenticationType)dr.GetByte(6);
				usergroup.Created = dr.GetDateTime(7);
				usergroup.Modified = dr.GetDateTime(8);
				list.Add(usergroup);
			}
		}

		/// <summary>
		/// The AccessType byte at ordinal 8 picks the concrete class: User for AccessType.User and
		/// UserGroup for anything else. Both are then filled through the shared IUserOrGroup
		/// members at ordinals 0 to 7.
		/// </summary>
		protected static void Fill(IDataReader dr, IList<IUserOrGroup> list)
		{
			IUserOrGroup userOrGroup = null;
			while (dr.Read()) {
				AccessType accessType = (AccessType)dr.GetByte(8);
				if(accessType == AccessType.User) userOrGroup = new User();
				else userOrGroup = new UserGroup();

				userOrGroup.ID = dr.GetInt32(0);
				userOrGroup.Name = dr.GetString(1);
				userOrGroup.Email = (dr.IsDBNull(2)) ? null : dr.GetString(2);
				userOrGroup.DistinguishedName = (dr.IsDBNull(3)) ? null : dr.GetString(3);
				userOrGroup.NetworkGuid = (dr.IsDBNull(4) ? null : dr.GetString(4));
				userOrGroup.AuthenticationType = (AuthenticationType)dr.GetByte(5);
				userOrGroup.Created = dr.GetDateTime(6);
				userOrGroup.Modified = dr.GetDateTime(7);
				list.Add(userOrGroup);
			}
		}

		/// <summary>
		/// Builds "ID,Name,Counter" from ordinals 3, 1 and 2. Example: a user with ID 7 named Ann
		/// and 12 items becomes "7,Ann,12".
		/// </summary>
		protected static void Fill(IDataReader dr, IList<string> list)
		{
			while (dr.Read())
			{
				list.Add(String.Format("{0},{1},{2}", dr.GetInt32(3), dr.GetString(1), dr.GetInt32(2)));
			}
		}

		/// <summary>
		/// Treats ContentType as a set of flags. Every named member except None and All whose bits
		/// are all contained in type contributes its numeric value. Example: a type combining
		/// members whose values are 1 and 4 yields "Type IN (1, 4)", and a single member yields
		/// "Type = 1".
		/// </summary>
		private static string GetTypeCondition(ContentType type)
		{
			List<string> list = new List<string>();

			if (type != ContentType.All)
			{
				foreach (var s in Enum.GetNames(typeof(ContentType)))
				{
					// Enum.Parse turns each name back into its value, so aliases and combined
					// members declared in the enum are tested too.
					var c = (ContentType)Enum.Parse(typeof(ContentType), s);

					if (c == ContentType.None)
						continue;

					if (c == ContentType.All)
						continue;

					if ((type & c) == c)
					{
						list.Add(c.ToString("d"));
					}
				}
			}

			if (list.Count == 1)
			{
				return "Type = " + list[0];
			}
			else if (list.Count > 1)
			{
				return "Type IN (" + String.Join(", ", list.ToArray()) + ")";
			}

			// Returns null when no member matched, including for ContentType.All.
			return null;
		}
		#endregion
	}
}
