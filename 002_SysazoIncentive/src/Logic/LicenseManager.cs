using System;
using System.Configuration;
using System.Globalization;
using System.IO;
using System.Net;
using System.Text;
using System.Web;
using System.Web.Caching;

using Sysazo.Incentive.Data;
using Sysazo.Incentive.Model;

namespace Sysazo.Incentive.Logic
{
    /// <summary>
    /// The licence. A key is judged by the vendor's licence server (appSettings
    /// incentive.licenseserver): it is posted there with the site's host name, and only an answer
    /// of 200 whose first line is "valid" (then the name, the number of users and the expiry date
    /// yyyy-MM-dd, one a line) accepts it. Any other answer, or none, refuses it, and its first
    /// line is the reason.
    /// </summary>
    public static class LicenseManager
    {
        public const string CACHE_KEY = "license";

        /// <summary>
        /// The setting that holds the last accepted key.
        /// </summary>
        public const string SETTING_KEY = "license.key";

        /// <summary>
        /// The licence of the stored key as the licence server judges it; kept in the cache for an
        /// hour. Without a key it is not valid.
        /// </summary>
        public static License Info
        {
            get
            {
                License license = (License)HttpRuntime.Cache[CACHE_KEY];
                if (license == null)
                {
                    license = Check(SettingsManager.Get(SETTING_KEY));
                    HttpRuntime.Cache.Insert(CACHE_KEY, license, null, DateTime.UtcNow.AddHours(1), Cache.NoSlidingExpiration);
                }

                return license;
            }
        }

        /// <summary>
        /// Has the licence server judge the key; an accepted key is stored. Message is empty when
        /// the key was accepted, else it tells why not.
        /// </summary>
        public static bool Update(string key, ref string message)
        {
            License license = Check(key);

            if (license.Valid)
            {
                SettingsManager.Insert(SETTING_KEY, license.Key);
                HttpRuntime.Cache.Insert(CACHE_KEY, license, null, DateTime.UtcNow.AddHours(1), Cache.NoSlidingExpiration);
                message = string.Empty;
            }
            else
            {
                message = license.Reason;
            }

            return license.Valid;
        }

        /// <summary>
        /// True when the licence is not valid or more users are enabled than it allows.
        /// </summary>
        public static bool UserCountExceeded()
        {
            License license = Info;
            return !license.Valid || LicenseAccess.GetUserCount() > license.Users;
        }

        /// <summary>
        /// Asks the licence server about the key.
        /// </summary>
        static License Check(string key)
        {
            License license = new License() { Key = key, Valid = false };

            if (string.IsNullOrEmpty(key))
            {
                license.Reason = "No licence key has been entered.";
                return license;
            }

            string url = ConfigurationManager.AppSettings["incentive.licenseserver"];
            if (string.IsNullOrEmpty(url))
            {
                license.Reason = "No licence server is configured.";
                return license;
            }

            string host = HttpContext.Current != null ? HttpContext.Current.Request.Url.Host : Environment.MachineName;
            byte[] form = Encoding.UTF8.GetBytes("key=" + HttpUtility.UrlEncode(key) + "&host=" + HttpUtility.UrlEncode(host));

            HttpStatusCode status;
            string[] lines;
            try
            {
                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
                request.Method = "POST";
                request.ContentType = "application/x-www-form-urlencoded";
                request.ContentLength = form.Length;
                request.Timeout = 15000;
                using (Stream stream = request.GetRequestStream())
                    stream.Write(form, 0, form.Length);

                HttpWebResponse response;
                try
                {
                    response = (HttpWebResponse)request.GetResponse();
                }
                catch (WebException e)
                {
                    response = e.Response as HttpWebResponse;
                    if (response == null)
                        throw;
                }

                using (response)
                using (StreamReader reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8))
                {
                    status = response.StatusCode;
                    lines = reader.ReadToEnd().Replace("\r", "").Split('\n');
                }
            }
            catch (Exception e)
            {
                license.Reason = "The licence server cannot be reached: " + e.Message;
                return license;
            }

            DateTime expires;
            int users;
            if (status != HttpStatusCode.OK || lines[0].Trim() != "valid" || lines.Length < 4
                || !int.TryParse(lines[2].Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out users)
                || !DateTime.TryParseExact(lines[3].Trim(), "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, out expires))
            {
                license.Reason = string.IsNullOrEmpty(lines[0].Trim()) ? "The licence server refused the key." : lines[0].Trim();
                return license;
            }

            license.Name = lines[1].Trim();
            license.Users = users;
            license.Expires = expires;

            if (expires < DateTime.Today)
            {
                license.Reason = string.Format("The licence expired on {0:yyyy-MM-dd}.", expires);
                return license;
            }

            license.Valid = true;
            return license;
        }
    }
}
