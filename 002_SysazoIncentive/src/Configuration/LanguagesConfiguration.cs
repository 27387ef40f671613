using System.Configuration;
namespace Sysazo.Incentive.Configuration
{
	/// <summary>
	/// The languages of the "incentive" section, one "add" element each, keyed by code.
	/// </summary>
	public class LanguagesConfiguration : ConfigurationElementCollection
	{
		protected override ConfigurationElement CreateNewElement()
		{
			return new LanguageConfiguration();
		}

		protected override object GetElementKey(ConfigurationElement element)
		{
			return ((LanguageConfiguration)element).Code;
		}
	}
}
