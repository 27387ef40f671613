using System.IO;
using System.Web;
using Sysazo.Incentive.Configuration;

namespace Sysazo.Incentive.Web.Helper
{
    /// <summary>
    /// URLs and folders of the web application.
    /// </summary>
    public class PathHelper
    {
        /// <summary>
        /// The application's URL path, ending with "/" (e.g. "/" or "/incentive/").
        /// </summary>
        public static string RootUrl()
        {
            return IncentiveConfiguration.Current.ApplicationPath;
        }

        /// <summary>
        /// Turns an application-relative URL ("~/x") into an absolute path ("/app/x"); other URLs are returned as they are.
        /// </summary>
        public static string ResolveUrl(string url)
        {
            if (url != null && url.StartsWith("~/"))
                return RootUrl() + url.Substring(2);
            return url;
        }

        /// <summary>
        /// The physical folder of the application, ending with a separator.
        /// </summary>
        public static string RootDir()
        {
            string dir = HttpRuntime.AppDomainAppPath;
            return dir.EndsWith(Path.DirectorySeparatorChar.ToString()) ? dir : dir + Path.DirectorySeparatorChar;
        }

        /// <summary>
        /// The temp folder (files/@temp of the configuration, below the application), ending with a separator.
        /// </summary>
        /// <param name="create">Creates the folder when it does not exist.</param>
        public static string GetTempDir(bool create)
        {
            string dir = Path.Combine(RootDir(), IncentiveConfiguration.Current.Files.Temp.Replace('\\', Path.DirectorySeparatorChar)) + Path.DirectorySeparatorChar;
            if (create && !Directory.Exists(dir))
                Directory.CreateDirectory(dir);
            return dir;
        }

        /// <summary>
        /// The URL of a file below the application folder.
        /// </summary>
        public static string ToUrl(string path)
        {
            string full = Path.GetFullPath(path.Replace('\\', Path.DirectorySeparatorChar));
            return RootUrl() + full.Substring(RootDir().Length).Replace(Path.DirectorySeparatorChar, '/');
        }
    }
}
