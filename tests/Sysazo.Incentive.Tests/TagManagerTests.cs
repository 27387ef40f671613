/*
 * Builds tagged pages with ContentManager and checks the tag cloud's counts, weights and order
 * within a subtree and under a reader's rights, then tag renaming and removal, and the cloud made
 * from recorded search terms. Every tag and search word carries a fresh suffix, so rows from other
 * tests in the shared database don't change the counts.
 */
using System.Collections.Generic;
using System.Linq;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;
using Xunit;

namespace Sysazo.Incentive.Tests
{
    /// <summary>
    /// Tags, the tag cloud and the search-term cloud through TagManager and ContentManager.
    /// </summary>
    public class TagManagerTests
    {
        /// <summary>
        /// Adds a visible page under parentID (null for a root page) with a unique title, the given
        /// tags and access entries; the returned object carries the ID that later calls use.
        /// </summary>
        static Article AddPage(int? parentID, string[] tags, params AccessControlEntry[] acl)
        {
            Article page = new Article()
            {
                ParentID = parentID, Title = UserManagerTests.Unique("Tagged "), Body = "<p>b</p>", Visible = true,
                AllowedChildren = ContentType.All, Tags = tags.ToList(), AccessControlList = acl
            };
            ContentManager.Insert(page, false);
            return page;
        }

        [Fact]
        public void TagCloud_CountsTheSubtreeThatTheUserMayRead()
        {
            string t = UserManagerTests.Unique("t");
            User admin = UserManagerTests.CreateUser(UserManagerTests.Unique("a"), true);
            User reader = UserManagerTests.CreateUser(UserManagerTests.Unique("r"), false);
            UserManager.CurrentUser = admin;
            // The root grants the reader read access, its child's entry gives group -1 no rights,
            // and the third root page lies outside the subtree.
            Article root = AddPage(null, new[] { t + "1", t + "2" }, new AccessControlEntry(reader.ID, null, AccessMask.Read));
            AddPage(root.ID, new[] { t + "1" }, new AccessControlEntry(null, -1, AccessMask.None));
            AddPage(null, new[] { t + "1" });

            IList<Tag> cloud = TagManager.GetTagCloud(root.ID, 10, TagSortOrder.Popularity);
            Assert.Equal(new[] { t + "1", t + "2" }, cloud.Select(x => x.Name));
            Assert.Equal(new[] { 2, 1 }, cloud.Select(x => x.Count));
            // Counts of 2 and 1 map to the top and bottom weights, 5 and 1.
            Assert.Equal(new[] { 5, 1 }, cloud.Select(x => x.Weight));
            // By name: the most used tags, then in alphabetical order.
            Assert.Equal(new[] { t + "1" }, TagManager.GetTagCloud(root.ID, 1, TagSortOrder.Name).Select(x => x.Name));
            // With no root the cloud covers the whole site, so the tag counts all three pages that
            // carry it.
            Assert.Equal(3, TagManager.GetTagCloud(null, 1000, TagSortOrder.Name).Single(x => x.Name == t + "1").Count);
            // A spread of counts that is no multiple of five (4, 2, 1) still gives the middle weights.
            Article spread = AddPage(null, new[] { t + "a", t + "b", t + "c" });
            AddPage(spread.ID, new[] { t + "a", t + "b" });
            AddPage(spread.ID, new[] { t + "a" });
            AddPage(spread.ID, new[] { t + "a" });
            Assert.Equal(new[] { 5, 3, 1 }, TagManager.GetTagCloud(spread.ID, 10, TagSortOrder.Popularity).Select(x => x.Weight));

            UserManager.CurrentUser = reader;
            // For the reader the child page no longer counts, which leaves each tag at 1.
            Assert.Equal(new[] { 1, 1 }, TagManager.GetTagCloud(root.ID, 10, TagSortOrder.Name).Select(x => x.Count));
        }

        [Fact]
        public void Rename_MergesTagsAndRebuildsTheTagsOfTheContent()
        {
            string t = UserManagerTests.Unique("n");
            UserManager.CurrentUser = UserManagerTests.CreateUser(UserManagerTests.Unique("a"), true);
            Article both = AddPage(null, new[] { t + "old", t + "new" });
            Article one = AddPage(null, new[] { t + "old" });

            // The page that held both names keeps a single copy of the merged tag, as the next
            // line shows.
            Assert.True(TagManager.Rename(t + "old", t + "new"));

            Assert.Equal(new[] { t + "new" }, TagManager.Get(both.ID));
            Assert.Equal(new[] { t + "new" }, ContentManager.Get(one.ID).Tags);
            Assert.Equal(new[] { both.ID, one.ID }, TagManager.GetByTagName(t + "new").OrderBy(id => id));
            // The search by the shared prefix finds the single merged tag, counted once on each of
            // the two pages.
            PagedList<Tag> found = TagManager.Search(t, 0, 10);
            Assert.Equal(1, found.ItemCount);
            Assert.Equal(2, Assert.Single(found).Count);

            Assert.True(TagManager.Remove(t + "new"));
            Assert.Empty(ContentManager.Get(one.ID).Tags);
        }

        [Fact]
        public void SearchTerms_OfFirstPagesMakeTheSearchCloud()
        {
            string word = UserManagerTests.Unique("q");
            UserManager.CurrentUser = UserManagerTests.CreateUser(UserManagerTests.Unique("a"), true);
            // Two searches of the first page and one of page index 1; the cloud count of 2 below
            // shows that only the first-page searches are recorded.
            ContentManager.Search(new Query() { Text = word, PageSize = 10 });
            ContentManager.Search(new Query() { Text = word, PageSize = 10 });
            ContentManager.Search(new Query() { Text = word, PageSize = 10, PageIndex = 1 });

            Assert.Equal(2, ContentManager.GetSearchCloud(Space.All, null, 1, 1000).Single(x => x.Name == word).Count);
            // Passing the first 8 of the word's 11 characters still returns this word, and only
            // it.
            Assert.Equal(new[] { word }, ContentManager.GetSearchCloud(Space.All, word.Substring(0, 8), 10).Select(x => x.Name));
        }
    }
}
