using System;
using System.Globalization;
using System.Linq;
using System.Threading;
using System.Web;

namespace Sysazo.Incentive.Web.UI.Managers
{
    /// <summary>
    /// Handles globalization and localization to help
    /// determine the correct culture and its resources.
    /// </summary>
    public class GlobalizationManager
    {
        /// <summary>
        /// Gets the current culture name
        /// (in two letter ISO language name (en)).
        /// </summary>
        /// <returns></returns>
        public static string GetTwoLetterLanguageName()
        {
            return Thread.CurrentThread.CurrentCulture.TwoLetterISOLanguageName;
        }

        /// <summary>
        /// Gets the culture by name
        /// (in two letter ISO language name (en)).
        /// </summary>
        /// <returns></returns>
        public static string GetTwoLetterLanguageName(string culture)
        {
            try
            {
                return CultureInfo.GetCultureInfo(culture).TwoLetterISOLanguageName;               
            }
            catch (Exception)
            {
                return GetTwoLetterLanguageName();
            }
        }

        /// <summary>
        /// Gets the current culture name (en-US).
        /// </summary>
        /// <returns></returns>
        public static string GetLanguageName()
        {
            return Thread.CurrentThread.CurrentCulture.Name;
        }

        public static string GetLanguageName(string culture)
        {
            try
            {
                return CultureInfo.GetCultureInfo(culture).Name;
            }
            catch (Exception)
            {
                return GetLanguageName();
            }
        }

        public static void SetCulture()
        {
            if (HttpContext.Current.Request.Cookies["language"] != null)
            {
                try
                {
                    Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture(HttpContext.Current.Request.Cookies["language"].Value);
                    Thread.CurrentThread.CurrentUICulture = Thread.CurrentThread.CurrentCulture;
                }
                catch (Exception)
                {
                }
            }
        }

        /// <summary>
        /// Gets the string from the global resource file using the key name provided.
        /// </summary>
        /// <param name="name">The name.</param>
        /// <returns></returns>
        public static string GetString(string name)
        {
            object str = HttpContext.GetGlobalResourceObject("incentive", name);
            if (str != null)
                return (string)str;

            return string.Empty;
        }
    }
}
