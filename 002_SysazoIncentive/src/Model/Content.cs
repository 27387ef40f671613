using System;
using System.Collections.Generic;
using Sysazo.Incentive.Collections;

namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// One row of dbo.Content. The subclass fixes Type; the File, Comment and FeedPackage columns
    /// live on their subclasses.
    /// </summary>
    [Serializable]
    public abstract class Content
    {
        private AttributeDictionary attributes = new AttributeDictionary();

        public int ID { get; set; }
        public int? ParentID { get; set; }
        public abstract ContentType Type { get; }
        public string Slug { get; set; }
        public string Title { get; set; }
        public string Summary { get; set; }
        public string Body { get; set; }
        public IList<string> Tags { get; set; }

        /// <summary>
        /// The tags as stored in the Tags column, joined by ", "; null when there are none.
        /// </summary>
        public string TagString
        {
            get { return Tags == null || Tags.Count == 0 ? null : string.Join(", ", Tags); }
        }

        public double Rating { get; set; }
        public int Views { get; set; }
        public short SortIndex { get; set; }
        public ContentType? AllowedChildren { get; set; }
        public string Template { get; set; }
        public IList<string> AllowedTemplates { get; set; }

        /// <summary>
        /// The allowed templates as stored in the AllowedTemplates column, joined by ", ".
        /// </summary>
        public string AllowedTemplatesString
        {
            get { return AllowedTemplates == null || AllowedTemplates.Count == 0 ? null : string.Join(", ", AllowedTemplates); }
        }

        public DateTime Created { get; set; }
        public int CreatedBy { get; set; }
        public string CreatedName { get; set; }
        public DateTime Modified { get; set; }
        public int ModifiedBy { get; set; }
        public string ModifiedName { get; set; }
        public bool Visible { get; set; }
        public DateTime? VisibleFrom { get; set; }
        public DateTime? VisibleTo { get; set; }
        public bool Deleted { get; set; }

        /// <summary>
        /// The row version; Update compares it to detect a concurrent change.
        /// </summary>
        public byte[] Version { get; set; }

        public string ChangeDescription { get; set; }

        /// <summary>
        /// Free attributes of the content, never null.
        /// </summary>
        public AttributeDictionary Attributes
        {
            get { return attributes; }
            set { attributes = value ?? new AttributeDictionary(); }
        }

        public int Likes { get; set; }

        /// <summary>
        /// The current user's effective rights on this content, as read with it.
        /// </summary>
        public AccessMask AccessMask { get; set; }

        public int CommentCount { get; set; }
        public string SearchText { get; set; }

        /// <summary>
        /// The access list to store with the content on insert; null keeps what is inherited.
        /// </summary>
        public IList<AccessControlEntry> AccessControlList { get; set; }
    }

    [Serializable]
    public class Article : Content
    {
        public override ContentType Type { get { return ContentType.Article; } }
    }

    [Serializable]
    public class Blog : Content
    {
        public override ContentType Type { get { return ContentType.Blog; } }
    }

    [Serializable]
    public class Post : Content
    {
        public override ContentType Type { get { return ContentType.Post; } }
    }

    [Serializable]
    public class Comment : Content
    {
        public override ContentType Type { get { return ContentType.Comment; } }
        public string ExternalName { get; set; }
        public string ExternalEmail { get; set; }
        public string ExternalUrl { get; set; }
    }

    [Serializable]
    public class File : Content
    {
        public override ContentType Type { get { return ContentType.File; } }
        public string MimeType { get; set; }
        public int? Size { get; set; }
    }

    [Serializable]
    public class Profile : Content
    {
        public override ContentType Type { get { return ContentType.Profile; } }
    }

    [Serializable]
    public class FeedPackage : Content
    {
        public override ContentType Type { get { return ContentType.FeedPackage; } }
        public bool IsShared { get; set; }

        /// <summary>
        /// The full-text filter on the package's items; Content has no column for it, so it is
        /// kept among the attributes.
        /// </summary>
        public string Filter
        {
            get { return Attributes["filter"]; }
            set { Attributes["filter"] = value; }
        }
    }

    /// <summary>
    /// Count of content created in one month.
    /// </summary>
    [Serializable]
    public class ContentArchive
    {
        public int Year { get; set; }
        public int Month { get; set; }
        public int Count { get; set; }
    }
}
