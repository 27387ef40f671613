/*
 * Configuration element with one optional "useragent" attribute, which has no default value.
 */
using System.Configuration;
namespace Sysazo.Incentive.Configuration
{
	public class FeedsConfiguration : ConfigurationElement
	{
		[ConfigurationProperty("useragent", IsRequired = false)]
		public string UserAgent
		{
			get { return (string)base["useragent"]; }
			set { base["useragent"] = value; }
		}
	}
}
