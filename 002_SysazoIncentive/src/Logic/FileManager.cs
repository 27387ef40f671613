using System;
using System.IO;
using System.Web;

using Sysazo.Incentive.Configuration;
using Sysazo.Incentive.Model;

namespace Sysazo.Incentive.Logic
{
    /// <summary>
    /// Handles the files on disk: the temporary folders of uploads and the stored files of File
    /// content with the files of their revisions.
    /// </summary>
    public static class FileManager
    {
        /// <summary>
        /// Creates a new, empty folder of its own below the temporary folder (files/@temp of the
        /// configuration, below the site), for example app_data\temp\3f2a...; two uploads of the
        /// same file name therefore never meet.
        /// </summary>
        public static DirectoryInfo CreateUniqueTempDirectory()
        {
            string temp = IncentiveConfiguration.Current.Files.Temp.Replace('\\', Path.DirectorySeparatorChar);
            string root = Path.Combine(HttpRuntime.AppDomainAppPath ?? AppDomain.CurrentDomain.BaseDirectory, temp);

            return Directory.CreateDirectory(Path.Combine(root, Guid.NewGuid().ToString("N")));
        }

        /// <summary>
        /// Copies a new upload (UploadedPath) to the file's place in the store and drops its old
        /// thumbnails. Nothing happens when no upload waits.
        /// </summary>
        internal static void Store(Model.File file)
        {
            if (string.IsNullOrEmpty(file.UploadedPath) || file.UploadedPath == file.FullPath)
                return;

            Directory.CreateDirectory(Path.GetDirectoryName(file.FullPath));
            System.IO.File.Copy(file.UploadedPath, file.FullPath, true);
            ImageManager.RemoveThumbnail(file, 0);
            file.UploadedPath = null;
        }

        /// <summary>
        /// Keeps a copy of the stored file as the file of the revision.
        /// </summary>
        internal static void KeepVersion(Model.File file, Revision revision)
        {
            if (System.IO.File.Exists(file.FullPath))
                System.IO.File.Copy(file.FullPath, file.GetVersionPath(revision), true);
        }

        /// <summary>
        /// Deletes the stored file, the files of its revisions and its thumbnails.
        /// </summary>
        internal static void Remove(Model.File file)
        {
            Remove(file.FullPath);

            string directory = Path.GetDirectoryName(file.FullPath);
            if (Directory.Exists(directory))
            {
                foreach (string path in Directory.GetFiles(directory, Path.GetFileName(file.FullPath) + "-rev*"))
                    Remove(path);
            }

            ImageManager.RemoveThumbnail(file, 0);
        }

        internal static void Remove(string path)
        {
            if (System.IO.File.Exists(path))
                System.IO.File.Delete(path);
        }
    }
}
