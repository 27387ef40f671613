/*
 * Tests content listing and access rules through ContentManager. Each test makes a fresh user with
 * UserManagerTests.CreateUser, sets it as the current user, builds a small article tree with
 * AddPage, then checks pages, totals, order, ancestors or effective access masks. Titles and names
 * go through UserManagerTests.Unique so that rows left by earlier runs do not collide. Each paged
 * call takes its total through a ref count, and the tests reset that count to zero before every
 * call.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;
using Xunit;

namespace Sysazo.Incentive.Tests
{
    /// <summary>
    /// Pages of content (children, subtrees, a user's content) and access control through
    /// ContentManager.
    /// </summary>
    public class ContentPagingTests
    {
        /// <summary>
        /// Inserts a visible article that allows every child type, with a body built from the
        /// title, so title "c" gets body "&lt;p&gt;c&lt;/p&gt;". Callers then use the returned
        /// article's ID, so the test relies on Insert having set it.
        /// </summary>
        static Article AddPage(int? parentID, string title, params AccessControlEntry[] acl)
        {
            Article page = new Article() { ParentID = parentID, Title = title, Body = "<p>" + title + "</p>", Visible = true, AllowedChildren = ContentType.All, AccessControlList = acl };
            ContentManager.Insert(page, false);
            return page;
        }

        [Fact]
        public void Children_ArePagedInTheAskedOrderWithTheirTotal()
        {
            // The current user is set before any insert, and the GetForUser call below counts the
            // content this user created.
            User admin = UserManagerTests.CreateUser(UserManagerTests.Unique("a"), true);
            UserManager.CurrentUser = admin;
            Article root = AddPage(null, UserManagerTests.Unique("Root "));
            foreach (string title in new[] { "c", "a", "e", "b", "d" })
                AddPage(root.ID, title);

            int count = 0;
            IList<SortItem> byTitle = new List<SortItem>() { new SortItem(SortColumn.Title, SortDirection.Descending) };
            // Sorting by title descending gives e, d, c, b, a. Page index 1 with size 2 skips e
            // and d and returns c and b. The ref count gets the total of all five children, not
            // the size of the page.
            PagedList<Content> page = ContentManager.GetChildren(root.ID, ContentType.Article, 1, 2, ref count, byTitle);
            Assert.Equal(new[] { "c", "b" }, page.Select(c => c.Title));
            Assert.Equal(5, count);
            // A null second argument still counts all five article children, the same total the
            // paged call reported.
            Assert.Equal(5, ContentManager.GetCount(root.ID, null, ContentType.Article));

            count = 0;
            // The admin created the root and its five children, so the total is 6, while page 0 of
            // size 4 holds only 4 of them.
            PagedList<Content> mine = ContentManager.GetForUser(admin.ID, ContentType.Article, ChangeItemType.CreatedBy, 0, 4, ref count);
            Assert.Equal(6, count);
            Assert.Equal(4, mine.Count);
        }

        [Fact]
        public void Children_WithoutAnAskedOrder_FollowTheStoredSortOrder()
        {
            UserManager.CurrentUser = UserManagerTests.CreateUser(UserManagerTests.Unique("a"), true);
            Article root = AddPage(null, UserManagerTests.Unique("Sorted "));
            Article first = AddPage(root.ID, "first"), second = AddPage(root.ID, "second"), third = AddPage(root.ID, "third");

            // The list gives the wanted order third, first, second, and GetChildren with no sort
            // items is expected to return them in that order.
            ContentManager.SetSortOrder(new List<Content>() { third, first, second });

            Assert.Equal(new[] { "third", "first", "second" }, ContentManager.GetChildren(root.ID, ContentType.Article).Select(c => c.Title));
        }

        [Fact]
        public void SubtreeSearch_PagesDescendantsAndParentsRunFromTheTop()
        {
            UserManager.CurrentUser = UserManagerTests.CreateUser(UserManagerTests.Unique("a"), true);
            Article root = AddPage(null, UserManagerTests.Unique("Top "));
            Article child = AddPage(root.ID, "child");
            Article grandchild = AddPage(child.ID, "grandchild");
            AddPage(grandchild.ID, "leaf");

            // The search covers the root and every level below it: root, child, grandchild and
            // leaf, so query.Count becomes 4. Ascending title order is expected as child,
            // grandchild, leaf, then the root's "Top …" title, a case-insensitive order. Page 1 of
            // size 2 therefore holds leaf and the root.
            Query query = new Query() { ParentID = root.ID, PageIndex = 1, PageSize = 2, SortItems = new List<SortItem>() { new SortItem(SortColumn.Title, SortDirection.Ascending) } };
            PagedList<Content> page = ContentManager.Search(query);
            Assert.Equal(4, query.Count);
            Assert.Equal(new[] { "leaf", root.Title }, page.Select(c => c.Title));

            // Ancestors of the grandchild are expected from the top down, root then child, without
            // the grandchild itself.
            Assert.Equal(new[] { root.ID, child.ID }, ContentManager.GetParents(grandchild.ID).Select(c => c.ID));
        }

        [Fact]
        public void AccessMask_JoinsTheEntriesOfUserGroupsAndEveryone()
        {
            User admin = UserManagerTests.CreateUser(UserManagerTests.Unique("a"), true);
            User user = UserManagerTests.CreateUser(UserManagerTests.Unique("u"), false);
            UserManager.CurrentUser = admin;
            UserGroup group = new UserGroup() { Name = UserManagerTests.Unique("g"), Created = DateTime.UtcNow, Modified = DateTime.UtcNow };
            UserManager.InsertUserGroup(group);
            user.Groups = new List<UserGroup>() { group };
            user.Enabled = false;
            UserManager.Update(user, true);
            // There are three entries: Read for group -1, Write for the user's group, and Create
            // for the user directly. The anonymous user is checked against the group -1 entry
            // below.
            Article page = AddPage(null, UserManagerTests.Unique("Acl "),
                new AccessControlEntry(null, -1, AccessMask.Read), new AccessControlEntry(null, group.ID, AccessMask.Write), new AccessControlEntry(user.ID, null, AccessMask.Create));

            UserManager.CurrentUser = user;
            // The user's mask is the bitwise OR of every entry it matches: Read from group -1,
            // Write through its group, and Create as the named user.
            Assert.Equal(AccessMask.Read | AccessMask.Write | AccessMask.Create, ContentManager.GetAccessMask(page.ID));
            Assert.Equal(3, ContentManager.GetAccessControlList(page.ID).Count);
            UserManager.CurrentUser = UserManager.AnonymousUser;
            // The anonymous user matches only the group -1 entry, so Read alone remains.
            Assert.Equal(AccessMask.Read, ContentManager.GetAccessMask(page.ID));
        }

        [Fact]
        public void RecursiveAccessList_OfAUserChangesOnlyWhatTheUserAdministers()
        {
            User admin = UserManagerTests.CreateUser(UserManagerTests.Unique("a"), true);
            User owner = UserManagerTests.CreateUser(UserManagerTests.Unique("o"), false);
            UserManager.CurrentUser = admin;
            // The same entry gives the owner every right, Administer included. It goes on the
            // root, on "owned" and into the new list.
            AccessControlEntry all = new AccessControlEntry(owner.ID, null, AccessMask.All);
            Article root = AddPage(null, UserManagerTests.Unique("Tree "), all);
            Article owned = AddPage(root.ID, "owned", all);
            Article foreign = AddPage(root.ID, "foreign", new AccessControlEntry(owner.ID, null, AccessMask.Read));

            UserManager.CurrentUser = owner;
            IList<AccessControlEntry> acl = new List<AccessControlEntry>() { all, new AccessControlEntry(null, -1, AccessMask.Read) };
            // With recursion on and Administer as the required right, the new two-entry list goes
            // to the root and to each descendant where the owner holds Administer. The call is
            // expected to return true.
            Assert.True(ContentManager.SetAccessControlList(root.ID, acl, true, AccessMask.Administer));

            // "owned" granted the owner every right, so it takes the new two-entry list.
            Assert.Equal(2, ContentManager.GetAccessControlList(owned.ID).Count);
            // "foreign" granted the owner only Read, so it keeps its single Read entry.
            Assert.Equal(AccessMask.Read, Assert.Single(ContentManager.GetAccessControlList(foreign.ID)).AccessMask);
        }
    }
}
