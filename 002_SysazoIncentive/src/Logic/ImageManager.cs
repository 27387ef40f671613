using System;
using System.IO;
using System.Text.RegularExpressions;

using Sysazo.Incentive.Model;

namespace Sysazo.Incentive.Logic
{
    /// <summary>
    /// Handles pictures: which files a browser shows as images, and the thumbnails of image
    /// files (drawn on first use by File.GetThumbPath).
    /// </summary>
    public static class ImageManager
    {
        static readonly string[] WebImageExtensions = { ".jpg", ".jpeg", ".gif", ".png" };

        /// <summary>
        /// A thumbnail's name: slug, "-", a size ("200") or width x height ("60x80"), and maybe
        /// "-" and an alignment, as File.GetThumbUrl makes it.
        /// </summary>
        static readonly Regex ThumbnailName = new Regex(@"^(.+)-(\d+(?:x\d+)?)(?:-(left|right|top|bottom|center))?$", RegexOptions.IgnoreCase | RegexOptions.Compiled);

        /// <summary>
        /// Whether a file name, path, address or extension (".png") is of a picture that browsers
        /// show: JPEG, GIF or PNG.
        /// </summary>
        public static bool IsWebImage(string fileName)
        {
            if (string.IsNullOrEmpty(fileName))
                return false;

            int query = fileName.IndexOf('?');
            if (query >= 0)
                fileName = fileName.Substring(0, query);

            int dot = fileName.LastIndexOf('.');
            string extension = dot >= 0 ? fileName.Substring(dot).ToLowerInvariant() : string.Empty;

            return Array.IndexOf(WebImageExtensions, extension) >= 0;
        }

        /// <summary>
        /// Splits a thumbnail's name into the file's slug, the size and the alignment (null when
        /// not given); for example "photo-60x80-top" gives { "photo", "60x80", "top" }. A name
        /// without a size comes back whole, with size null.
        /// </summary>
        public static string[] ParseThumbnail(string slug)
        {
            Match match = ThumbnailName.Match(slug ?? string.Empty);
            if (!match.Success)
                return new string[] { slug, null, null };

            return new string[] { match.Groups[1].Value, match.Groups[2].Value, match.Groups[3].Success ? match.Groups[3].Value : null };
        }

        /// <summary>
        /// Deletes the file's thumbnails of one size (fitting in size x size), or all of them
        /// with size 0.
        /// </summary>
        public static void RemoveThumbnail(Model.File file, int size)
        {
            if (!Directory.Exists(Model.File.ThumbDirectory))
                return;

            string pattern = size == 0 ? file.ID + "-*" : file.ID + "-" + size;
            foreach (string path in Directory.GetFiles(Model.File.ThumbDirectory, pattern))
                System.IO.File.Delete(path);
        }

        /// <summary>
        /// Draws the file's thumbnails that exist anew from the stored file.
        /// </summary>
        public static void RecreateThumbnails(Model.File file)
        {
            if (!Directory.Exists(Model.File.ThumbDirectory))
                return;

            foreach (string path in Directory.GetFiles(Model.File.ThumbDirectory, file.ID + "-*"))
            {
                string[] parsed = ParseThumbnail(Path.GetFileName(path));
                if (parsed[1] == null)
                    continue;

                System.IO.File.Delete(path);
                string[] dims = parsed[1].Split('x');
                if (dims.Length == 1)
                    file.GetThumbPath(int.Parse(dims[0]));
                else if (parsed[2] == null)
                    file.GetThumbPath(int.Parse(dims[0]), int.Parse(dims[1]));
                else
                    file.GetThumbPath(int.Parse(dims[0]), int.Parse(dims[1]), (Alignment)Enum.Parse(typeof(Alignment), parsed[2], true));
            }
        }
    }
}
