using System;
using System.Collections.Generic;

namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// A content search: the filters, the sort order and the page wanted. Count carries the total
    /// hit count in and out (0 asks the search to count). Paging is on when PageSize is above 0.
    /// </summary>
    public class Query
    {
        public Query()
        {
            ContentType = ContentType.All;
            Space = Space.All;
            AccessMask = AccessMask.Read;
            Deep = true;
            AddSearchTerm = true;
            SortItems = new List<SortItem>();
        }

        /// <summary>
        /// The full-text search text; null searches without text.
        /// </summary>
        public string Text { get; set; }

        /// <summary>
        /// The terms that the search read from Text.
        /// </summary>
        public IList<string> SearchTerms { get; set; }

        public int? ParentID { get; set; }

        /// <summary>
        /// With ParentID: true searches the whole subtree, false the direct children only.
        /// </summary>
        public bool Deep { get; set; }

        public ContentType ContentType { get; set; }
        public Space Space { get; set; }
        public string Tag { get; set; }
        public IList<string> Tags { get; set; }
        public DateTime? FromDate { get; set; }
        public DateTime? ToDate { get; set; }

        /// <summary>
        /// The rights the user must have on each hit.
        /// </summary>
        public AccessMask AccessMask { get; set; }

        /// <summary>
        /// True searches the recycle bin (deleted content) instead of live content.
        /// </summary>
        public bool SearchDeleted { get; set; }

        /// <summary>
        /// True also finds content that is hidden from the user.
        /// </summary>
        public bool IncludeHidden { get; set; }

        public IList<SortItem> SortItems { get; set; }
        public int PageIndex { get; set; }
        public int PageSize { get; set; }
        public int Count { get; set; }

        public bool Paging
        {
            get { return PageSize > 0; }
        }

        /// <summary>
        /// Whether the search text is recorded among the search terms.
        /// </summary>
        public bool AddSearchTerm { get; set; }

        /// <summary>
        /// How long the search took.
        /// </summary>
        public TimeSpan ExecutionTime { get; set; }
    }

    /// <summary>
    /// One column of a sort order.
    /// </summary>
    public class SortItem
    {
        public SortItem()
        {
        }

        public SortItem(SortColumn column, SortDirection direction)
        {
            Column = column;
            Direction = direction;
        }

        public SortColumn Column { get; set; }
        public SortDirection Direction { get; set; }
    }
}
