using System.Web.UI;
using Sysazo.Incentive.Collections;

namespace Sysazo.Incentive.Web.UI.Base
{
    /// <summary>
    /// Base of the widget controls that WidgetUIManager puts into a dock. The settings live in
    /// view state (the keys of the site's UI.Controls.WidgetControlBase), so they survive postbacks.
    /// </summary>
    public class WidgetControlBase : UserControl
    {
        /// <summary>
        /// The ID of the stored widget (Model.Widget.ID).
        /// </summary>
        public string WidgetID
        {
            get { return (string)ViewState["widgetid"]; }
            set { ViewState["widgetid"] = value; }
        }

        /// <summary>
        /// The widget's ID in widgets.xml (Model.Widget.WidgetID).
        /// </summary>
        public string WidgetName
        {
            get { return (string)ViewState["widgetname"]; }
            set { ViewState["widgetname"] = value; }
        }

        public AttributeDictionary WidgetConfiguration
        {
            get
            {
                if (ViewState["WidgetConfiguration"] == null)
                    ViewState["WidgetConfiguration"] = new AttributeDictionary();
                return (AttributeDictionary)ViewState["WidgetConfiguration"];
            }
            set { ViewState["WidgetConfiguration"] = value; }
        }

        public bool ReadOnly
        {
            get { return ViewState["isreadonly"] != null && (bool)ViewState["isreadonly"]; }
            set { ViewState["isreadonly"] = value; }
        }

        /// <summary>
        /// Whether the dock holding the widget is collapsed.
        /// </summary>
        public bool Collapsed
        {
            get { return ViewState["collapsed"] != null && (bool)ViewState["collapsed"]; }
            set { ViewState["collapsed"] = value; }
        }
    }
}
