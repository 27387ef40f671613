/*
 * Configuration element for one macro. The required "name" attribute is its collection key, and
 * "type" is also required; both are stored as plain strings.
 */
using System.Configuration;
namespace Sysazo.Incentive.Configuration
{
	public class MacroConfiguration : ConfigurationElement
	{
		[ConfigurationProperty("name", IsRequired = true, IsKey = true)]
		public string Name
		{
			get { return (string)base["name"]; }
			set { base["name"] = value; }
		}

		[ConfigurationProperty("type", IsRequired = true)]
		public string Type
		{
			get { return (string)base["type"]; }
			set { base["type"] = value; }
		}
	}
}
