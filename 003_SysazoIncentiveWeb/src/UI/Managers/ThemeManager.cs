using System.IO;
using Sysazo.Incentive.Configuration;
using Sysazo.Incentive.Web.Helper;
using System.Web;
using System.Web.Caching;

namespace Sysazo.Incentive.Web.UI.Managers
{
    /// <summary>
    /// Provides an interface for managing themes.
    /// </summary>
    public class ThemeManager
    {
        /// <summary>
        /// Gets the current theme.
        /// </summary>
        /// <value>The current theme.</value>
        public static ThemeConfiguration CurrentTheme
        {
            get
            {
                return IncentiveConfiguration.Current.Theme;
            }
        }

        /// <summary>
        /// Gets the default theme (that is specified in web.config).
        /// </summary>
        /// <value>The default theme.</value>
        public static ThemeConfiguration DefaultTheme
        {
            get
            {
                return IncentiveConfiguration.Current.DefaultTheme;
            }
        }

        /// <summary>
        /// Gets the current theme URL.
        /// </summary>
        public static string CurrentThemeUrl
        {
            get
            {
                return PathHelper.ResolveUrl(string.Format("~/theme/{0}/", CurrentTheme.Name));
            }
        }

        /// <summary>
        /// Gets the "\theme\name\" + relativeUrl or
        /// theme\default\ + relativeUrl path.
        /// </summary>
        /// <param name="relativeUrl">The relative URL.</param>
        /// <returns></returns>
        public static string GetUrl(string relativeUrl)
        {
            string host=HttpContext.Current.Request.Url.Host;
            string cacheKey = string.Format("theme-{0}-{1}",host, relativeUrl);
            string path = (string)HttpRuntime.Cache[cacheKey];
            
            if (path == null)
            {
                path = PathHelper.ResolveUrl(string.Format("~/theme/{0}/{1}", CurrentTheme.Name, relativeUrl));

                //Check if the file exists if not load from default
                if (!File.Exists(HttpContext.Current.Server.MapPath(path)))
                    path = PathHelper.ResolveUrl(string.Format("~/theme/{0}/{1}", DefaultTheme.Name, relativeUrl));

                HttpRuntime.Cache[cacheKey] = path;
            }

            return path;
        }
    }
}
