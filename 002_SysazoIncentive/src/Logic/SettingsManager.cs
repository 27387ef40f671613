using System;
using Sysazo.Incentive.Data;
using System.Collections.Generic;
using System.Web;

namespace Sysazo.Incentive.Logic
{
    public static class SettingsManager
    {
        public const string CACHE_KEY = @"setting-{0}";

        /// <summary>
        /// Sets the value for the given setting key.
        /// </summary>
        /// <param name="key"></param>
        /// <param name="value"></param>
        public static void Insert(string key, string value)
        {
            if (SettingsManager.Get(key) != null)
                SettingsAccess.Update(key, value);
            else
                SettingsAccess.Insert(key, value);

            HttpRuntime.Cache[String.Format(CACHE_KEY, key)] = value;
        }

        /// <summary>
        /// Retrieves the setting for the given key.
        /// </summary>
        /// <param name="key"></param>
        /// <returns></returns>
        public static string Get(string key)
        {
            return Get(key, null);
        }

        /// <summary>
        /// Retrieves the setting for the given key.
        /// </summary>
        /// <param name="key"></param>
        /// <returns></returns>
        public static string Get(string key, string defaultValue)
        {
            string value = (string)HttpRuntime.Cache[String.Format(CACHE_KEY, key)];
            if (value == null)
            {
                KeyValuePair<string, string> item = SettingsAccess.Get(key);
                if (item.Value != null)
                {
                    value = item.Value;
                    HttpRuntime.Cache[String.Format(CACHE_KEY, key)] = value;
                }
                else
                {
                    value = defaultValue;
                }
            }

            return value;
        }

        /// <summary>
        /// Retrieves a list of settings starting with the given key string.
        /// </summary>
        /// <param name="query"></param>
        /// <returns></returns>
        public static IList<KeyValuePair<string, string>> GetStartingWith(string query)
        {
            return SettingsAccess.GetStartingWith(query);
        }

        /// <summary>
        /// Removes the setting for the given key.
        /// </summary>
        /// <param name="key"></param>
        public static void Remove(string key)
        {
            SettingsAccess.Remove(key);

            HttpRuntime.Cache.Remove(String.Format(CACHE_KEY, key));
        }

        #region Incentive-specific

        public static string GetDatabaseVersion()
        {
            return SettingsAccess.GetDatabaseVersion();
        }

        #endregion
    }
}
