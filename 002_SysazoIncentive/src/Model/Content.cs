using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Configuration;
using Sysazo.Incentive.Logic;

namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// One row of dbo.Content. The subclass fixes Type; the File, Comment and FeedPackage columns
    /// live on their subclasses.
    /// </summary>
    [Serializable]
    public abstract class Content : ILikeable
    {
        private AttributeDictionary attributes = new AttributeDictionary();
        private IList<AccessControlEntry> accessControlList;

        public int ID { get; set; }
        public int? ParentID { get; set; }
        public abstract ContentType Type { get; }
        public string Slug { get; set; }
        public string Title { get; set; }
        public string Summary { get; set; }
        public string Body { get; set; }
        public IList<string> Tags { get; set; } = new List<string>();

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
        /// Of stored content it is read from the database on first use when it was not set.
        /// </summary>
        public IList<AccessControlEntry> AccessControlList
        {
            get
            {
                if (accessControlList == null && ID != 0)
                    accessControlList = ContentManager.GetAccessControlList(ID);
                return accessControlList;
            }
            set { accessControlList = value; }
        }

        /// <summary>
        /// Visible when Visible is set and UTC now lies inside the optional From/To window.
        /// </summary>
        public Visibility VisibilityState
        {
            get
            {
                DateTime now = DateTime.UtcNow;
                return Visible && (VisibleFrom == null || VisibleFrom <= now) && (VisibleTo == null || VisibleTo >= now)
                    ? Visibility.Visible : Visibility.Hidden;
            }
        }

        /// <summary>
        /// The body as an element named body (added around the body when it has none).
        /// </summary>
        public XElement BodyXml
        {
            get
            {
                string body = Body ?? string.Empty;
                return XElement.Parse(body.TrimStart().StartsWith("<body") ? body : "<body>" + body + "</body>");
            }
        }

        /// <summary>
        /// The friendly address below the site root, e.g. "~/wiki/start".
        /// </summary>
        public virtual string RelativeUrl
        {
            get { return "~/" + UrlPrefix + "/" + Slug; }
        }

        /// <summary>
        /// The address from the server root, e.g. "/wiki/start".
        /// </summary>
        public string Url
        {
            get { return IncentiveConfiguration.Current.ApplicationPath + RelativeUrl.Substring(2); }
        }

        /// <summary>
        /// The full address, e.g. "http://host/wiki/start".
        /// </summary>
        public string AbsoluteUrl
        {
            get { return IncentiveConfiguration.Current.RootUrl + RelativeUrl.Substring(2); }
        }

        /// <summary>
        /// The first folder of the friendly address of this type.
        /// </summary>
        protected virtual string UrlPrefix
        {
            get { return "wiki"; }
        }

        /// <summary>
        /// The parent content, or null at the top or when the user may not read it.
        /// </summary>
        public Content Parent
        {
            get { return ParentID.HasValue ? ContentManager.Get(ParentID.Value) : null; }
        }

        /// <summary>
        /// The ancestors, the top one first.
        /// </summary>
        public IList<Content> Parents
        {
            get { return ContentManager.GetParents(ID); }
        }

        /// <summary>
        /// The kept revisions of the content.
        /// </summary>
        public IList<Revision> Revisions
        {
            get
            {
                int count;
                return ContentManager.GetRevisions(ID, 0, 0, out count);
            }
        }

        /// <summary>
        /// The number of files directly below the content.
        /// </summary>
        public int FileCount
        {
            get { return ContentManager.GetCount(ID, null, ContentType.File); }
        }

        /// <summary>
        /// The first file below the content whose attribute of that name is "1".
        /// </summary>
        protected File GetMarkedFile(string attribute)
        {
            return ContentManager.GetChildren(ID, ContentType.File).OfType<File>().FirstOrDefault(f => f.Attributes[attribute] == "1");
        }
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
        protected override string UrlPrefix { get { return "blog"; } }

        /// <summary>
        /// The blog's picture: its file marked with the attribute avatar = 1.
        /// </summary>
        public File Avatar
        {
            get { return GetMarkedFile("avatar"); }
        }
    }

    [Serializable]
    public class Post : Content
    {
        public override ContentType Type { get { return ContentType.Post; } }
        protected override string UrlPrefix { get { return "post"; } }
    }

    [Serializable]
    public class Comment : Content
    {
        public override ContentType Type { get { return ContentType.Comment; } }

        /// <summary>
        /// The address of the comment on its parent's page ("~/post/x#12").
        /// </summary>
        public override string RelativeUrl
        {
            get
            {
                Content parent = Parent;
                return (parent == null ? "~/" : parent.RelativeUrl) + "#" + ID;
            }
        }
        public string ExternalName { get; set; }
        public string ExternalEmail { get; set; }
        public string ExternalUrl { get; set; }
    }

    [Serializable]
    public class File : Content
    {
        public override ContentType Type { get { return ContentType.File; } }
        protected override string UrlPrefix { get { return "file"; } }
        public string MimeType { get; set; }
        public int? Size { get; set; }

        /// <summary>
        /// Where a new upload waits (a temporary file) until Insert or Update stores it at FullPath.
        /// </summary>
        public string UploadedPath { get; set; }

        /// <summary>
        /// The extension of the file name (Title), e.g. ".png".
        /// </summary>
        public string Extension
        {
            get { return Path.GetExtension(Title ?? string.Empty); }
        }

        /// <summary>
        /// The folder of the stored files (files/@path of the configuration, below the site).
        /// </summary>
        internal static string Directory
        {
            get
            {
                string path = IncentiveConfiguration.Current.Files.Path.Replace('\\', Path.DirectorySeparatorChar);
                return Path.Combine(System.Web.HttpRuntime.AppDomainAppPath ?? AppDomain.CurrentDomain.BaseDirectory, path);
            }
        }

        /// <summary>
        /// The folder of the thumbnails, below Directory. A thumbnail is named by the file's ID
        /// and its size: "12-200" (fits in 200 x 200), "12-200x0" (200 wide), "12-60x80-top"
        /// (cropped to 60 x 80).
        /// </summary>
        internal static string ThumbDirectory
        {
            get { return Path.Combine(Directory, "thumbs"); }
        }

        /// <summary>
        /// The stored file: its ID in Directory.
        /// </summary>
        public string FullPath
        {
            get { return Path.Combine(Directory, ID.ToString()); }
        }

        /// <summary>
        /// Where the file of an earlier revision is kept: FullPath + "-rev" + the version.
        /// </summary>
        public string GetVersionPath(Revision revision)
        {
            return FullPath + "-rev" + revision.Version;
        }

        /// <summary>
        /// A thumbnail that fits in size x size; made on first use.
        /// </summary>
        public string GetThumbPath(int size)
        {
            string path = Path.Combine(ThumbDirectory, ID + "-" + size);
            if (!System.IO.File.Exists(path))
                DrawThumbnail(path, size, size, false, Alignment.Center);
            return path;
        }

        /// <summary>
        /// A thumbnail of that width and height; 0 for one of them keeps the proportions.
        /// </summary>
        public string GetThumbPath(int width, int height)
        {
            string path = Path.Combine(ThumbDirectory, ID + "-" + width + "x" + height);
            if (!System.IO.File.Exists(path))
                DrawThumbnail(path, width, height, false, Alignment.Center);
            return path;
        }

        /// <summary>
        /// A thumbnail of exactly width x height, cut from the scaled picture at the alignment.
        /// </summary>
        public string GetThumbPath(int width, int height, Alignment alignment)
        {
            string path = Path.Combine(ThumbDirectory, ID + "-" + width + "x" + height + "-" + alignment.ToString().ToLowerInvariant());
            if (!System.IO.File.Exists(path))
                DrawThumbnail(path, width, height, true, alignment);
            return path;
        }

        /// <summary>
        /// The address of a thumbnail of that width and height ("~/file/slug-200x0?type=thumb").
        /// </summary>
        public string GetThumbUrl(int width, int height)
        {
            return RelativeUrl + "-" + width + "x" + height + "?type=thumb";
        }

        /// <summary>
        /// The address of a thumbnail that fits in size x size ("~/file/slug-200?type=thumb").
        /// </summary>
        public string GetThumbUrl(int size)
        {
            return RelativeUrl + "-" + size + "?type=thumb";
        }

        private void DrawThumbnail(string path, int width, int height, bool crop, Alignment alignment)
        {
            using (System.Drawing.Image image = System.Drawing.Image.FromFile(FullPath))
            {
                double scaleX = width > 0 ? (double)width / image.Width : 0;
                double scaleY = height > 0 ? (double)height / image.Height : 0;
                // Fit: the smaller scale of the given sides; crop: the larger, then cut.
                double scale = crop ? Math.Max(scaleX, scaleY)
                    : (scaleX == 0 ? scaleY : scaleY == 0 ? scaleX : Math.Min(scaleX, scaleY));
                int drawWidth = Math.Max(1, (int)Math.Round(image.Width * scale));
                int drawHeight = Math.Max(1, (int)Math.Round(image.Height * scale));
                int targetWidth = crop ? width : drawWidth;
                int targetHeight = crop ? height : drawHeight;

                int x = (targetWidth - drawWidth) / 2, y = (targetHeight - drawHeight) / 2;
                if (alignment == Alignment.Left) x = 0;
                if (alignment == Alignment.Right) x = targetWidth - drawWidth;
                if (alignment == Alignment.Top) y = 0;
                if (alignment == Alignment.Bottom) y = targetHeight - drawHeight;

                using (System.Drawing.Bitmap thumb = new System.Drawing.Bitmap(targetWidth, targetHeight))
                {
                    using (System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(thumb))
                    {
                        g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
                        g.DrawImage(image, x, y, drawWidth, drawHeight);
                    }
                    System.IO.Directory.CreateDirectory(ThumbDirectory);
                    thumb.Save(path, image.RawFormat);
                }
            }
        }
    }

    [Serializable]
    public class Profile : Content
    {
        public override ContentType Type { get { return ContentType.Profile; } }
        protected override string UrlPrefix { get { return "user"; } }

        /// <summary>
        /// The user's picture: the profile's file marked with the attribute profileimage = 1.
        /// </summary>
        public File ProfileImage
        {
            get { return GetMarkedFile("profileimage"); }
        }
    }

    [Serializable]
    public class FeedPackage : Content
    {
        public override ContentType Type { get { return ContentType.FeedPackage; } }
        protected override string UrlPrefix { get { return "feed"; } }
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
