using System;

namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// The kinds of content, one flag per subclass of Content. The SQL pins Comment = 8 (ChildCount),
    /// FeedPackage = 64 and Article = 1 (SetAllowedChildren). Stored as tinyint.
    /// </summary>
    [Flags]
    public enum ContentType : byte
    {
        None = 0,
        Article = 1,
        Blog = 2,
        Post = 4,
        Comment = 8,
        File = 16,
        Profile = 32,
        FeedPackage = 64,
        All = 127
    }

    /// <summary>
    /// Rights on content. FeedAccess writes All as CAST(31 AS TINYINT).
    /// </summary>
    [Flags]
    public enum AccessMask : byte
    {
        None = 0,
        Read = 1,
        Create = 2,
        Write = 4,
        Delete = 8,
        Administer = 16,
        All = 31
    }

    /// <summary>
    /// The part of the site content belongs to (Content.Space, Search.Space). All selects every space.
    /// </summary>
    [Flags]
    public enum Space : byte
    {
        Wiki = 1,
        Blog = 2,
        All = 3
    }

    /// <summary>
    /// State of a queued mail (MailQueue.StatusCode). All is a filter only.
    /// </summary>
    public enum NotificationStatus : byte
    {
        Queued = 0,
        Sent = 1,
        Failed = 2,
        All = 255
    }

    /// <summary>
    /// Where a user or group is kept: in the database or in the directory. Stored as tinyint.
    /// </summary>
    public enum AuthenticationType : byte
    {
        Database = 0,
        Directory = 1
    }

    /// <summary>
    /// Tells a user from a group in a mixed list.
    /// </summary>
    public enum AccessType : byte
    {
        User = 0,
        UserGroup = 1
    }

    /// <summary>
    /// Which change of content is meant. CreatedBy and ModifiedBy are pasted into SQL as Content
    /// columns; RawEditor ranks by created content.
    /// </summary>
    public enum ChangeItemType
    {
        CreatedBy,
        ModifiedBy,
        RawEditor
    }

    /// <summary>
    /// Content sort columns; the names are pasted into SQL as Content columns, but Popularity
    /// (Views + Likes).
    /// </summary>
    public enum SortColumn
    {
        Title,
        Created,
        Modified,
        Popularity,
        SortIndex,
        ID
    }

    /// <summary>
    /// User sort columns; the names are pasted into SQL as [User] columns.
    /// </summary>
    public enum SortUserColumn
    {
        Name,
        Created
    }

    public enum SortDirection
    {
        Ascending,
        Descending
    }

    /// <summary>
    /// Order of a tag cloud: by name, or by count.
    /// </summary>
    public enum TagSortOrder
    {
        Name,
        Popularity
    }

    public enum LinkBackType
    {
        Pingback = 1,
        Trackback = 2
    }

    public enum FullTextSearchOptions
    {
        None = 0,
        TrimPrefixAll = 1
    }

    /// <summary>
    /// Whether content is shown now (see Content.VisibilityState).
    /// </summary>
    public enum Visibility
    {
        Hidden,
        Visible
    }

    /// <summary>
    /// Which part of a picture a cropped thumbnail keeps.
    /// </summary>
    public enum Alignment
    {
        Center,
        Top,
        Bottom,
        Left,
        Right
    }
}
