/*
 * Configuration element for one language. The required "code" attribute is its collection key, and
 * "name" is also required.
 */
using System.Configuration;
namespace Sysazo.Incentive.Configuration
{
	public class LanguageConfiguration : ConfigurationElement
	{
		[ConfigurationProperty("code", IsRequired = true, IsKey = true)]
		public string Code
		{
			get { return (string)base["code"]; }
			set { base["code"] = value; }
		}

		[ConfigurationProperty("name", IsRequired = true)]
		public string Name
		{
			get { return (string)base["name"]; }
			set { base["name"] = value; }
		}
	}
}
