/*
 * Configuration element holding two relative folder paths, "path" and "temp". Each is optional and
 * falls back to a folder under app_data.
 */
using System.Configuration;
namespace Sysazo.Incentive.Configuration
{
	public class FilesConfiguration : ConfigurationElement
	{
		[ConfigurationProperty("path", DefaultValue = "app_data\\files", IsRequired = false)]
		public string Path
		{
			get { return (string)base["path"]; }
			set { base["path"] = value; }
		}

		[ConfigurationProperty("temp", DefaultValue = "app_data\\temp", IsRequired = false)]
		public string Temp
		{
			get { return (string)base["temp"]; }
			set { base["temp"] = value; }
		}
	}
}
