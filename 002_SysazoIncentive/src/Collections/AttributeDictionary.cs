/*
 * Stores string attributes and converts them to and from a flat XML form: an "attributes" root
 * with one child element per key, holding that key's value. StringDictionary keeps its keys in
 * lower case, so element names written by ToXml come out lower-cased whatever case they were added
 * in.
 */
using System;
using System.Collections.Specialized;
using System.Text;
using System.Xml.Linq;
namespace Sysazo.Incentive.Collections
{
	[Serializable]
	public class AttributeDictionary : StringDictionary
	{
		/// <summary>
		/// Returns null, not an empty root element, when there are no keys.
		/// </summary>
		public string ToXml()
		{
			XElement attributesElem;

			if (Keys.Count > 0)
			{
				attributesElem = new XElement("attributes");

				foreach (string key in Keys)
				{
					attributesElem.Add(new XElement(key, this[key]));
				}
			}
			else
				return null;

			return attributesElem.ToString();
		}

		public override string ToString()
		{
			if (Keys.Count > 0)
			{
				StringBuilder builder = new StringBuilder();

				foreach (string key in Keys)
				{
					builder.Append(this[key]).Append(" ");
				}

				return builder.ToString();
			}

			return null;
		}

		public static AttributeDictionary FromXml(string xml)
		{
			Collections.AttributeDictionary paramDictionary = new AttributeDictionary();

			XElement xDoc;

			// A null input yields an empty dictionary. A repeated child element name makes Add
			// throw, because StringDictionary rejects duplicate keys.
			if (xml != null)
			{
				xDoc = XElement.Parse(xml);

				foreach (XElement xElem in xDoc.Elements())
					paramDictionary.Add(xElem.Name.ToString(), (string)xElem.Value);
			}

			return paramDictionary;
		}
	}
}
