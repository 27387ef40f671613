using System.Collections.Generic;
using Sysazo.Incentive.Collections;

namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// A tab of widgets on a page, for a content item and/or a user.
    /// </summary>
    public class WidgetTab
    {
        public int ID { get; set; }
        public string PageName { get; set; }
        public int? ContentID { get; set; }
        public int? UserID { get; set; }
        public string TabName { get; set; }
        public int TabOrder { get; set; }
        public int Columns { get; set; }
        public bool Shared { get; set; }
        public bool Forced { get; set; }

        /// <summary>
        /// The widgets of the tab, as the manager reads them.
        /// </summary>
        public IList<Widget> Widgets { get; set; }
    }

    /// <summary>
    /// One widget on a tab; WidgetID names its kind, Configuration holds its settings.
    /// </summary>
    public class Widget
    {
        private AttributeDictionary configuration = new AttributeDictionary();

        public int ID { get; set; }
        public int WidgetTabID { get; set; }
        public string WidgetID { get; set; }

        public AttributeDictionary Configuration
        {
            get { return configuration; }
            set { configuration = value ?? new AttributeDictionary(); }
        }

        public string State { get; set; }
    }
}
