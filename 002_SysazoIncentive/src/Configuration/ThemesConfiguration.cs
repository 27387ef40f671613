using System.Configuration;
namespace Sysazo.Incentive.Configuration
{
	/// <summary>
	/// The themes of the "incentive" section, one "add" element each, keyed by name.
	/// </summary>
	public class ThemesConfiguration : ConfigurationElementCollection
	{
		public ThemeConfiguration this[int index]
		{
			get { return (ThemeConfiguration)BaseGet(index); }
		}

		/// <summary>
		/// Null when no theme has that name.
		/// </summary>
		public new ThemeConfiguration this[string name]
		{
			get { return (ThemeConfiguration)BaseGet(name); }
		}

		protected override ConfigurationElement CreateNewElement()
		{
			return new ThemeConfiguration();
		}

		protected override object GetElementKey(ConfigurationElement element)
		{
			return ((ThemeConfiguration)element).Name;
		}
	}
}
