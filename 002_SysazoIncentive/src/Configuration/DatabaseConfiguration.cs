/*
 * Configuration element with one optional "defaultdatabase" attribute, which defaults to an empty
 * string.
 */
using System.Configuration;
namespace Sysazo.Incentive.Configuration
{
	public class DatabaseConfiguration : ConfigurationElement
	{
		[ConfigurationProperty("defaultdatabase", DefaultValue = "", IsRequired = false)]
		public string DefaultDatabase
		{
			get { return (string)base["defaultdatabase"]; }
			set { base["defaultdatabase"] = value; }
		}
	}
}
