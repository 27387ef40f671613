using System;
using System.Collections.Generic;

namespace Sysazo.Incentive.Collections
{
    /// <summary>
    /// One page of a longer list: the items of the page, which page it is and how many items
    /// the whole list holds (ItemCount). A PageSize of 0 means one page with everything.
    /// </summary>
    [Serializable]
    public class PagedList<T> : List<T>
    {
        public PagedList(IList<T> items, int pageIndex, int pageSize, int itemCount)
            : base(items)
        {
            PageIndex = pageIndex;
            PageSize = pageSize;
            ItemCount = itemCount;
        }

        public int PageIndex { get; private set; }
        public int PageSize { get; private set; }

        /// <summary>
        /// The number of items of the whole list, all pages.
        /// </summary>
        public int ItemCount { get; private set; }

        public bool HasPreviousPage
        {
            get { return PageIndex > 0; }
        }

        public bool HasNextPage
        {
            get { return PageSize > 0 && (PageIndex + 1) * PageSize < ItemCount; }
        }
    }
}
