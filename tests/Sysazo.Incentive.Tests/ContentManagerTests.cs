/*
 * Runs the Logic managers for content, revisions, access, the recycle bin, subscriptions, the mail
 * queue and the licence against the test database as xUnit facts. Each fact first sets
 * UserManager.CurrentUser, which decides what the following calls may see and change, then inserts
 * its own pages and checks the outcome through the managers' own read methods. Titles and search
 * words come from UserManagerTests.Unique, so a fact does not match rows that other facts or
 * earlier runs left in the same database. The class keeps no state of its own; what carries
 * between calls is the static current user and the database.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Exceptions;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;
using Xunit;

namespace Sysazo.Incentive.Tests
{
    /// <summary>
    /// The Logic managers of content, revisions, access, recycle bin, subscriptions, the mail
    /// queue and the licence, on the test database.
    /// </summary>
    public class ContentManagerTests
    {
        /// <summary>
        /// Each call makes a new user under a fresh unique name, so no two facts share a user.
        /// </summary>
        static User CreateUser(bool isAdmin)
        {
            return UserManagerTests.CreateUser(UserManagerTests.Unique("cm"), isAdmin);
        }

        /// <summary>
        /// The page is visible and may hold children of any type; with no entries passed, params
        /// gives an empty access list, not null.
        /// </summary>
        static Article NewPage(string title, string body, params AccessControlEntry[] acl)
        {
            return new Article() { Title = title, Body = body, Visible = true, AllowedChildren = ContentType.All, AccessControlList = acl };
        }

        /// <summary>
        /// A word no other page contains, so a search for it can only find this fact's pages.
        /// </summary>
        static string Word()
        {
            return UserManagerTests.Unique("w");
        }

        [Fact]
        public void Update_KeepsTheEarlierStateAsRevision()
        {
            UserManager.CurrentUser = CreateUser(true);
            Article page = NewPage("First title", "<p>first</p>");
            ContentManager.Insert(page, false);

            page.Title = "Second title";
            page.Body = "<p>second</p>";
            Assert.True(ContentManager.Update(page, true, "changed"));

            int count;
            IList<Revision> revisions = ContentManager.GetRevisions(page.ID, 0, 0, out count);
            Content stored = ContentManager.Get(page.ID);
            Assert.Equal("Second title", stored.Title);
            Assert.Equal("changed", stored.ChangeDescription);
            Assert.Single(revisions);
            // The revision holds the state from before the update: the first title, as version 1.
            Assert.Equal("First title", revisions[0].Title);
            Assert.Equal(1, revisions[0].Version);

            // A stale copy (its Version read before the update) is refused.
            Content stale = ContentManager.Get(page.ID);
            ContentManager.Update(page, false);
            // The stale copy still carries the Version read before the second update, so Update
            // refuses it by returning false rather than throwing.
            Assert.False(ContentManager.Update(stale, false));
        }

        [Fact]
        public void Insert_StoresACommentPostedWithoutAllowedChildren()
        {
            UserManager.CurrentUser = CreateUser(true);
            Article page = NewPage("Commented", "<p>text</p>");
            ContentManager.Insert(page, false);

            Comment comment = new Comment() { ParentID = page.ID, Title = "Re", Body = "<p>nice</p>", Visible = true };
            Assert.True(ContentManager.Insert(comment, false));
            // A comment inserted without AllowedChildren is read back with ContentType.All.
            Assert.Equal(ContentType.All, ContentManager.Get(comment.ID).AllowedChildren);
        }

        [Fact]
        public void StoredContent_HasAnEmptyTagListAndReadsItsAccessList()
        {
            User reader = CreateUser(false);
            UserManager.CurrentUser = CreateUser(true);
            Article page = NewPage("Untagged", "<p>g</p>", new AccessControlEntry(reader.ID, null, AccessMask.Read));
            ContentManager.Insert(page, false);

            Content stored = ContentManager.Get(page.ID);

            // Tags of stored content come back as an empty list, not null.
            Assert.Empty(stored.Tags);
            Assert.Contains(stored.AccessControlList, e => e.UserID == reader.ID && e.AccessMask == AccessMask.Read);
        }

        [Fact]
        public void Insert_InATransactionLeftIncomplete_IsRolledBack()
        {
            UserManager.CurrentUser = CreateUser(true);
            Article parent = NewPage("Parent", "<p>h</p>");
            ContentManager.Insert(parent, false);
            Article child = NewPage("Rolled back " + Word(), "<p>i</p>");
            // The child is inserted with a null access list, not an empty one.
            child.AccessControlList = null;
            child.ParentID = parent.ID;

            // The scope is disposed without Complete, so the insert is rolled back and GetCount
            // finds no article under the parent.
            using (new System.Transactions.TransactionScope())
                ContentManager.Insert(child, false);

            Assert.Equal(0, ContentManager.GetCount(parent.ID, null, ContentType.Article));
        }

        [Fact]
        public void Search_KeepsAMovedPage_AndAnyAndNoneOfTheWordsKeepTheirMeaning()
        {
            UserManager.CurrentUser = CreateUser(true);
            string all = Word(), any = Word(), none = Word();
            Article found = NewPage("Found", "<p>" + all + " " + any + "</p>");
            Article excluded = NewPage("Excluded", "<p>" + all + " " + any + " " + none + "</p>");
            Article target = NewPage("Target", "<p>j</p>");
            ContentManager.Insert(found, false);
            ContentManager.Insert(excluded, false);
            ContentManager.Insert(target, false);
            // The matching page is moved under another page first, so the search must still find
            // it in its new place.
            ContentManager.Move(found.ID, target.ID);

            // As the advanced search writes "all these words", "any of these words", "none of these words".
            PagedList<Content> result = ContentManager.Search(new Query() { Text = all + " ( OR " + Word() + " OR " + any + ") NOT " + none, PageSize = 10 });

            // Compares the whole sequence, so the result must be exactly the one page.
            Assert.Equal(new[] { found.ID }, result.Select(c => c.ID));
        }

        [Fact]
        public void Comment_OfAReaderIsStoredAndItsAuthorMayEditIt()
        {
            User reader = CreateUser(false);
            UserManager.CurrentUser = CreateUser(true);
            Article page = NewPage("Open for comments", "<p>k</p>", new AccessControlEntry(reader.ID, null, AccessMask.Read));
            ContentManager.Insert(page, false);

            UserManager.CurrentUser = reader;
            Comment comment = new Comment() { ParentID = page.ID, Title = "Re", Body = "<p>first</p>", Visible = true };
            // A user with only Read on the page may still add a comment under it.
            Assert.True(ContentManager.Insert(comment, false));
            Article subpage = NewPage("Not allowed", "<p>l</p>");
            subpage.ParentID = page.ID;
            // An article under the same page needs more than Read, so the insert throws
            // AccessException.
            Assert.Throws<AccessException>(() => ContentManager.Insert(subpage, false));

            Comment stored = (Comment)ContentManager.Get(comment.ID);
            stored.Body = "<p>edited</p>";
            // The comment's author may update it, although the author has only Read on the page.
            Assert.True(ContentManager.Update(stored, false));
            Assert.Equal("<p>edited</p>", ContentManager.Get(comment.ID).Body);
        }

        [Fact]
        public void Search_FindsPageByAWordOfItsBody()
        {
            UserManager.CurrentUser = CreateUser(true);
            string word = Word();
            Article page = NewPage("Searched page", "<p>text with " + word + " inside</p>");
            ContentManager.Insert(page, false);

            PagedList<Content> result = ContentManager.Search(new Query() { Text = word, PageSize = 10 });

            Assert.Contains(result, c => c.ID == page.ID);
        }

        [Fact]
        public void Get_ShowsOnlyContentTheUserMayRead()
        {
            User admin = CreateUser(true);
            User reader = CreateUser(false);
            UserManager.CurrentUser = admin;
            Article readable = NewPage("Readable", "<p>a</p>", new AccessControlEntry(reader.ID, null, AccessMask.Read));
            Article closed = NewPage("Closed", "<p>b</p>");
            ContentManager.Insert(readable, false);
            ContentManager.Insert(closed, false);

            UserManager.CurrentUser = reader;

            Content seen = ContentManager.Get(readable.ID);
            Assert.NotNull(seen);
            // The content read by the reader carries the reader's own rights in AccessMask.
            Assert.Equal(AccessMask.Read, seen.AccessMask);
            // Content the reader may not read gives null from Get rather than an exception, while
            // a write attempt through Update throws.
            Assert.Null(ContentManager.Get(closed.ID));
            Assert.False(ContentManager.HasAccess(readable.ID, AccessMask.Write));
            Assert.Throws<AccessException>(() => ContentManager.Update(seen, true));
        }

        [Fact]
        public void Delete_MovesPageAndSubpageToRecycleBinAndRestoreBringsPageBack()
        {
            UserManager.CurrentUser = CreateUser(true);
            Article page = NewPage("Binned " + Word(), "<p>c</p>");
            ContentManager.Insert(page, false);
            Article child = NewPage("Binned child", "<p>d</p>");
            child.ParentID = page.ID;
            ContentManager.Insert(child, false);

            ContentManager.Delete(page.ID, true);

            // After this Delete call neither the page nor its child is returned by Get, and both
            // show up in a SearchDeleted query.
            Assert.Null(ContentManager.Get(page.ID));
            Assert.Null(ContentManager.Get(child.ID));
            PagedList<Content> bin = ContentManager.Search(new Query() { SearchDeleted = true });
            Assert.Contains(bin, c => c.ID == page.ID);
            Assert.Contains(bin, c => c.ID == child.ID);

            ContentManager.Restore(page.ID);

            // Only the restored page is checked here; the child's state is left unasserted.
            Assert.NotNull(ContentManager.Get(page.ID));
        }

        [Fact]
        public void GetSlug_AddsANumberWhenTheSlugIsTaken()
        {
            UserManager.CurrentUser = CreateUser(true);
            string word = Word();
            ContentManager.Insert(NewPage("Start Page " + word, "<p>e</p>"), false);

            // Worked case: "Start Page w!" is lowercased, spaces become hyphens and "!" is
            // dropped, giving "start-page-w"; the page inserted above already holds that slug, so
            // "-2" is appended.
            Assert.Equal("start-page-" + word + "-2", ContentManager.GetSlug("Start Page " + word + "!", true));
        }

        [Fact]
        public void Subscriber_GetsAQueuedMailWhenThePageChanges()
        {
            User admin = CreateUser(true);
            User reader = CreateUser(false);
            // Notifications are switched on through this setting before the page changes.
            SettingsManager.Insert("notify.enabled", "1");
            UserManager.CurrentUser = admin;
            Article page = NewPage("Watched " + Word(), "<p>f</p>", new AccessControlEntry(reader.ID, null, AccessMask.Read));
            ContentManager.Insert(page, false);

            NotificationManager.Insert(reader.ID, page.ID, true);
            Assert.NotNull(NotificationManager.Get(reader.ID, page.ID));

            page.Body = "<p>changed</p>";
            ContentManager.Update(page, true);

            // The queued mail is picked by the reader's address from what Get(0, 1000) returns.
            MailQueue mail = MailQueueManager.Get(0, 1000).FirstOrDefault(m => m.Recipient == reader.Email);
            Assert.NotNull(mail);
            Assert.Contains(page.Title, mail.Subject);
            // The mail is only queued at this point, so its status is Queued, not sent.
            Assert.Equal(NotificationStatus.Queued, mail.Status);
        }

        [Fact]
        public void License_RefusedKeyLeavesLicenceInvalidAndNoUserCanBeAdded()
        {
            UserManager.CurrentUser = CreateUser(true);
            string message = "";

            // A refused key makes Update return false and leaves an explanation in message.
            Assert.False(LicenseManager.Update("ABCD-EFGH-1234", ref message));

            Assert.False(string.IsNullOrEmpty(message));
            Assert.False(LicenseManager.Info.Valid);
            // With the licence invalid, adding a user throws LicenseException even for an admin.
            Assert.Throws<LicenseException>(() => UserManager.Insert(new User() { Name = "New", Username = "new" + Word(), Enabled = true }));
        }
    }
}
