/*
 * Configuration element for one theme. The required "name" is its collection key and "displayname"
 * is required too. The optional "hostname" lets IncentiveConfiguration.Theme pick the theme by
 * request host.
 */
using System.Configuration;
namespace Sysazo.Incentive.Configuration
{
	public class ThemeConfiguration : ConfigurationElement
	{
		[ConfigurationProperty("name", IsRequired = true, IsKey = true)]
		public string Name
		{
			get { return (string)base["name"]; }
			set { base["name"] = value; }
		}

		[ConfigurationProperty("displayname", IsRequired = true)]
		public string DisplayName
		{
			get { return (string)base["displayname"]; }
			set { base["displayname"] = value; }
		}

		[ConfigurationProperty("hostname", IsRequired = false)]
		public string HostName
		{
			get { return (string)base["hostname"]; }
			set { base["hostname"] = value; }
		}
	}
}
