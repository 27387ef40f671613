/*
 * Maps the "incentive" configuration section: nested files, database and feeds elements, plus
 * collections of themes, languages and macros. Current reads the section from the application
 * configuration on each call. Theme, RootUrl and ApplicationPath also read the current HTTP
 * request when there is one, and otherwise fall back to fixed values.
 */
using System;
using System.Configuration;
using System.Web;
namespace Sysazo.Incentive.Configuration
{
	public class IncentiveConfiguration : ConfigurationSection
	{
		public static IncentiveConfiguration Current
		{
			get
			{
				return (IncentiveConfiguration)ConfigurationManager.GetSection("incentive");
			}
		}

		[ConfigurationProperty("files", IsRequired = false)]
		public FilesConfiguration Files
		{
			get { return (FilesConfiguration)base["files"]; }
			set { base["files"] = value; }
		}

		[ConfigurationProperty("database", IsRequired = false)]
		public DatabaseConfiguration Database
		{
			get { return (DatabaseConfiguration)base["database"]; }
			set { base["database"] = value; }
		}

		[ConfigurationProperty("feeds", IsRequired = false)]
		public FeedsConfiguration Feeds
		{
			get { return (FeedsConfiguration)base["feeds"]; }
			set { base["feeds"] = value; }
		}

		[ConfigurationProperty("themes", IsDefaultCollection = true)]
		public ThemesConfiguration Themes
		{
			get { return (ThemesConfiguration)base["themes"]; }
			set { base["themes"] = value; }
		}

		[ConfigurationProperty("languages", IsDefaultCollection = true)]
		public LanguagesConfiguration Languages
		{
			get { return (LanguagesConfiguration)base["languages"]; }
			set { base["languages"] = value; }
		}

		[ConfigurationProperty("macros", IsDefaultCollection = true)]
		public MacrosConfiguration Macros
		{
			get { return (MacrosConfiguration)base["macros"]; }
			set { base["macros"] = value; }
		}

		/// <summary>
		/// Resolution order is a theme keyed "default", then the first theme with no hostname, then
		/// the first theme in the collection.
		/// </summary>
		public ThemeConfiguration DefaultTheme
		{
			get
			{
				if (Themes["default"] != null)
					return Themes["default"];

				foreach (ThemeConfiguration element in Themes)
				{
					if (element.HostName == null)
						return element;
				}
				return Themes[0];
			}
		}

		/// <summary>
		/// Picks the first theme whose hostname equals the request's host. Outside a request, or
		/// when no hostname matches, it falls back to the first theme, not to DefaultTheme.
		/// </summary>
		public ThemeConfiguration Theme
		{
			get
			{
				if (HttpContext.Current != null && HttpContext.Current.Request != null)
				{
					foreach (ThemeConfiguration element in Themes)
					{
						if (element.HostName != null && element.HostName == HttpContext.Current.Request.Url.Host)
							return element;
					}
				}

				return Themes[0];
			}
		}

		/// <summary>
		/// Scheme, host and port of the request followed by ApplicationPath. Without a request it
		/// is only "/".
		/// </summary>
		public string RootUrl
		{
			get
			{
				if (HttpContext.Current != null && HttpContext.Current.Request != null)
				{
					return HttpContext.Current.Request.Url.GetLeftPart(UriPartial.Authority)
						+ ApplicationPath;
				}
				return ApplicationPath;
			}
		}

		/// <summary>
		/// Always ends in a slash: a request path of "/app" gives "/app/", while "/" is returned
		/// unchanged.
		/// </summary>
		public string ApplicationPath
		{
			get
			{
				if (HttpContext.Current != null && HttpContext.Current.Request != null)
				{
					if (HttpContext.Current.Request.ApplicationPath.EndsWith("/"))
						return HttpContext.Current.Request.ApplicationPath;

					return HttpContext.Current.Request.ApplicationPath + "/";
				}
				return "/";
			}
		}
	}
}
