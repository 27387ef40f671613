/*
 * Inserts three widget tabs for one page and a widget with one configuration value. It then
 * checks, through WidgetManager, tab order by user and by page, the widget read back from storage,
 * updates and deletion.
 */
using System.Linq;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;
using Xunit;

namespace Sysazo.Incentive.Tests
{
    /// <summary>
    /// Widget tabs and their widgets through WidgetManager.
    /// </summary>
    public class WidgetManagerTests
    {
        [Fact]
        public void TabsOfAUser_ComeForcedFirstThenByOrder_WithTheirWidgets()
        {
            string page = UserManagerTests.Unique("page");
            User user = UserManagerTests.CreateUser(UserManagerTests.Unique("w"), false);
            WidgetTab second = new WidgetTab() { PageName = page, UserID = user.ID, TabName = "second", TabOrder = 2, Columns = 2 };
            WidgetTab first = new WidgetTab() { PageName = page, UserID = user.ID, TabName = "first", TabOrder = 1, Columns = 2 };
            // The forced tab belongs to user -1 and has the highest order, yet GetTabsByUser lists
            // it first, ahead of this user's own tabs sorted by TabOrder.
            WidgetTab forced = new WidgetTab() { PageName = page, UserID = -1, TabName = "forced", TabOrder = 5, Columns = 1, Forced = true };
            foreach (WidgetTab tab in new[] { second, first, forced })
                Assert.True(WidgetManager.Insert(tab));
            Widget widget = new Widget() { WidgetTabID = first.ID, WidgetID = "rss", State = "open" };
            // This configuration value is read back from the stored widget, so it is saved
            // together with the widget.
            widget.Configuration["url"] = "http://example.org/rss";
            Assert.True(WidgetManager.Insert(widget));

            Assert.Equal(new[] { forced.ID, first.ID, second.ID }, WidgetManager.GetTabsByUser(page, user.ID).Select(t => t.ID));
            Widget stored = Assert.Single(WidgetManager.GetTab(first.ID).Widgets);
            Assert.Equal("http://example.org/rss", stored.Configuration["url"]);

            stored.State = "closed";
            Assert.True(WidgetManager.Update(stored));
            Assert.Equal("closed", WidgetManager.GetWidget(widget.ID).State);
            // Order 3 moves this tab after second (2), while forced stays first.
            first.TabOrder = 3;
            Assert.True(WidgetManager.Update(first));
            Assert.Equal(new[] { "forced", "second", "first" }, WidgetManager.GetTabsByUser(page, user.ID).Select(t => t.TabName));

            Assert.True(WidgetManager.DeleteWidget(widget.ID));
            Assert.True(WidgetManager.DeleteTab(first.ID));
            // By page, the remaining tabs come as second (2) then forced (5), so in this listing
            // the forced tab is ordered by TabOrder alone.
            Assert.Equal(new[] { "second", "forced" }, WidgetManager.GetTabsByPage(page).Select(t => t.TabName));
        }
    }
}
