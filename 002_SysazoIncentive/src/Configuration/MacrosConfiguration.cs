using System.Configuration;
namespace Sysazo.Incentive.Configuration
{
	/// <summary>
	/// The macros of the "incentive" section, one "add" element each, keyed by name.
	/// </summary>
	public class MacrosConfiguration : ConfigurationElementCollection
	{
		protected override ConfigurationElement CreateNewElement()
		{
			return new MacroConfiguration();
		}

		protected override object GetElementKey(ConfigurationElement element)
		{
			return ((MacroConfiguration)element).Name;
		}
	}
}
