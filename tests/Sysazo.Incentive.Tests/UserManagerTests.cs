/*
 * Exercises users, groups, memberships, searches, statuses, likes and password sign-in through
 * UserManager against the test database. CreateUser writes user rows straight into the User table.
 * Most tests set UserManager.CurrentUser first. Names carry a Unique suffix, so searches by prefix
 * see only what the test itself created.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;
using Microsoft.Practices.EnterpriseLibrary.Data;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Helpers;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;
using Xunit;

namespace Sysazo.Incentive.Tests
{
    /// <summary>
    /// Users, groups, memberships, statuses and sign-in through UserManager on the test database.
    /// </summary>
    public class UserManagerTests
    {
        /// <summary>
        /// A user row as UserAccess.Insert writes it (UserManager.Insert asks for a valid licence,
        /// which no test has).
        /// </summary>
        internal static User CreateUser(string name, bool isAdmin)
        {
            Database database = DatabaseHelper.CreateDatabase();
            // One batch inserts the row, using the name as both name and username, and returns
            // SCOPE_IDENTITY converted to int, so the (int) cast on ExecuteScalar's result below
            // holds.
            DbCommand command = database.GetSqlStringCommand(@"INSERT INTO dbo.[User] (Name, Email, Username, Type, Created, Modified, IsAdmin, Enabled, StatusModified)
VALUES (@Name, @Email, @Name, 0, GETUTCDATE(), GETUTCDATE(), @IsAdmin, 1, GETUTCDATE());
SELECT CONVERT(int, SCOPE_IDENTITY())");
            database.AddInParameter(command, "Name", DbType.String, name);
            database.AddInParameter(command, "Email", DbType.String, name + "@example.org");
            database.AddInParameter(command, "IsAdmin", DbType.Boolean, isAdmin);
            User user = UserManager.Get((int)database.ExecuteScalar(command));
            user.Identity = new Security.IncentiveIdentity(name, true);
            return user;
        }

        internal static string Unique(string prefix)
        {
            // Format N gives 32 hex digits without hyphens, and taking the first 10 makes
            // Unique("m") an 11-character string.
            return prefix + Guid.NewGuid().ToString("N").Substring(0, 10);
        }

        /// <summary>
        /// Inserts a group with a fixed description and the current UTC times, and fails the test
        /// at once if the insert reports false.
        /// </summary>
        static UserGroup CreateGroup(string name)
        {
            UserGroup group = new UserGroup() { Name = name, Description = "d", Created = DateTime.UtcNow, Modified = DateTime.UtcNow };
            Assert.True(UserManager.InsertUserGroup(group));
            return group;
        }

        [Fact]
        public void Memberships_ArePagedByNameFromBothSides()
        {
            string prefix = Unique("m");
            User admin = CreateUser(prefix + "admin", true);
            UserManager.CurrentUser = admin;
            // The groups are created in the order b, a, c, so the sorted results below can only
            // come from ordering by name.
            UserGroup b = CreateGroup(prefix + "b"), a = CreateGroup(prefix + "a"), c = CreateGroup(prefix + "c");
            User member = CreateUser(prefix + "member", false);
            member.Groups = new List<UserGroup>() { b, a, c };
            // Without a licence only a disabled user can be saved.
            member.Enabled = false;
            Assert.True(UserManager.Update(member, true));

            int count = 0;
            // Sorted by name the groups are a, b, c: page index 1 with size 2 holds only c, while
            // count receives the total of 3.
            PagedList<UserGroup> page = UserManager.GetUserGroups(member.ID, 1, 2, ref count);
            Assert.Equal(3, count);
            Assert.Equal(new[] { c.ID }, page.Select(g => g.ID));
            Assert.Equal(new[] { a.ID, b.ID, c.ID }, UserManager.GetUserGroups(member.ID).Select(g => g.ID));

            count = 0;
            // From the group's side, group a lists the member as its only user.
            Assert.Equal(new[] { member.ID }, UserManager.GetUsers(a.ID, 0, 10, ref count).Select(u => u.ID));
            Assert.Equal(a.ID, UserManager.GetUserGroupByName(prefix + "a").ID);

            // Rewriting the memberships drops the old ones.
            member.Groups = new List<UserGroup>() { c };
            UserManager.Update(member, true);
            Assert.Equal(new[] { c.ID }, UserManager.GetUserGroups(member.ID).Select(g => g.ID));
            Assert.True(UserManager.RemoveUserGroup(c.ID));
            Assert.Null(UserManager.GetUserGroup(c.ID));
        }

        [Fact]
        public void SearchUsersAndGroups_MergesBothByName()
        {
            string prefix = Unique("s");
            UserManager.CurrentUser = CreateUser(prefix + "b", true);
            UserGroup group = CreateGroup(prefix + "a");
            CreateUser(prefix + "c", false);

            int count = 0;
            // Groups and users are merged and sorted by name: group a, then the admin b, then user
            // c. Page 0 of size 2 gives a and b, and count is 3 for both kinds together.
            PagedList<IUserOrGroup> page = UserManager.SearchUsersAndGroups(prefix, 0, 2, ref count);
            Assert.Equal(3, count);
            Assert.Equal(new[] { prefix + "a", prefix + "b" }, page.Select(x => x.Name));
            Assert.Equal(AccessType.UserGroup, page[0].AccessType);
            Assert.Equal(AccessType.User, page[1].AccessType);

            count = 0;
            // Search covers users only, b and c, so page index 1 of size 1 gives c and count is 2.
            Assert.Equal(new[] { prefix + "c" }, UserManager.Search(prefix, 1, 1, ref count).Select(u => u.Name));
            Assert.Equal(2, count);
        }

        [Fact]
        public void Statuses_ArePagedNewestFirstAndLikesAreCounted()
        {
            User user = CreateUser(Unique("st"), false);
            User fan = CreateUser(Unique("fan"), false);
            UserManager.CurrentUser = user;
            UserManager.InsertStatus(user.ID, "first");
            System.Threading.Thread.Sleep(10); // the second status is stored at a later time
            UserManager.InsertStatus(user.ID, "second");
            Assert.Equal("second", UserManager.Get(user.ID).Status);

            int count = 0;
            // Statuses come newest first: with page size 1 the first page holds only "second",
            // while count still reports both.
            PagedList<UserStatus> statuses = UserManager.GetUserStatus(user.ID, 0, 1, ref count);
            Assert.Equal(2, count);
            UserStatus newest = Assert.Single(statuses);
            Assert.Equal("second", newest.Status);

            UserManager.Like(newest.ID, fan.ID);
            // A second like from the same user is not counted again, so Likes stays at 1.
            UserManager.Like(newest.ID, fan.ID);
            Assert.Equal(1, UserManager.GetUserStatus(newest.ID).Likes);
            Assert.True(UserManager.IsLiked(newest.ID, fan.ID));
            UserManager.Unlike(newest.ID, fan.ID);
            Assert.Equal(0, UserManager.GetUserStatus(newest.ID).Likes);

            // Called with null and the user's ID, the removal also takes the newest status, which
            // then reads back as null.
            Assert.True(UserManager.RemoveUserStatus(null, user.ID));
            Assert.Null(UserManager.GetUserStatus(newest.ID));
        }

        [Fact]
        public void Authenticate_TakesTheSetPasswordAndRecordsTheLogin()
        {
            User user = CreateUser(Unique("pw"), false);
            Assert.True(UserManager.SetPassword(user.ID, "secret"));

            // A wrong password gives null and leaves LastLogin unset; only the right password
            // records the time.
            Assert.Null(UserManager.Authenticate(user.Username, "wrong"));
            Assert.Null(UserManager.Get(user.ID).LastLogin);
            User signedIn = UserManager.Authenticate(user.Username, "secret");
            Assert.Equal(user.ID, signedIn.ID);
            // LastLogin is compared with UtcNow within a minute either way, so it is stored in
            // UTC.
            Assert.InRange(UserManager.Get(user.ID).LastLogin.Value, DateTime.UtcNow.AddMinutes(-1), DateTime.UtcNow.AddMinutes(1));
            Assert.Equal(user.ID, UserManager.GetByEmail(user.Email).ID);
        }
    }
}
