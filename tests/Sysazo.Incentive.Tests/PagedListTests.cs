/*
 * Checks what a PagedList built from a page index, a page size and a total item count reports
 * about neighbouring pages, and the count it keeps.
 */
using Sysazo.Incentive.Collections;
using Xunit;

namespace Sysazo.Incentive.Tests
{
    public class PagedListTests
    {
        /// <summary>
        /// Index 1 of size 10 over 20 items is the last of two pages, so that case expects a
        /// previous page and no next one.
        /// </summary>
        [Theory]
        [InlineData(0, 10, 25, false, true)]
        [InlineData(2, 10, 25, true, false)]
        [InlineData(1, 10, 20, true, false)]
        [InlineData(0, 0, 25, false, false)]
        public void PagesBeforeAndAfter(int pageIndex, int pageSize, int itemCount, bool previous, bool next)
        {
            var page = new PagedList<int>(new[] { 1, 2 }, pageIndex, pageSize, itemCount);

            Assert.Equal(previous, page.HasPreviousPage);
            Assert.Equal(next, page.HasNextPage);
            Assert.Equal(itemCount, page.ItemCount);
        }
    }
}
