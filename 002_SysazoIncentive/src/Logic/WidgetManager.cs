using System.Collections.Generic;
using Sysazo.Incentive.Data;
using Sysazo.Incentive.Model;

using System.Xml.Serialization;

namespace Sysazo.Incentive.Logic
{
    public static class WidgetManager
    {
        /// <summary>
        /// Deletes a widget tab.
        /// </summary>
        /// <param name="widgetTabID"></param>
        /// <returns></returns>
        public static bool DeleteTab(int widgetTabID)
        {
            return WidgetAccess.DeleteTab(widgetTabID);
        }

        /// <summary>
        /// Deletes a widget.
        /// </summary>
        /// <returns></returns>
        public static bool DeleteWidget(int widgetID)
        {
            return WidgetAccess.DeleteWidget(widgetID);
        }

        /// <summary>
        /// Gets a widget tab for the given tab ID.
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        public static WidgetTab GetTab(int ID)
        {
            WidgetTab widgetTab = WidgetAccess.GetTab(ID);
            if (widgetTab != null)
                widgetTab.Widgets = WidgetAccess.GetWidgetsByTab(widgetTab.ID);
            return widgetTab;
        }

        /// <summary>
        /// Gets list of widget tabs for the given page name.
        /// </summary>
        /// <param name="pageName"></param>
        /// <returns></returns>
        public static IList<WidgetTab> GetTabsByPage(string pageName)
        {
            IList<WidgetTab> tabs = WidgetAccess.GetTabsByPage(pageName);
            foreach (WidgetTab t in tabs)
                t.Widgets = WidgetAccess.GetWidgetsByTab(t.ID);

            return tabs;
        }

        /// <summary>
        /// Gets a list of widget tabs by page.
        /// </summary>
        /// <param name="pageName"></param>
        /// <param name="contentID"></param>
        /// <returns></returns>
        public static IList<WidgetTab> GetTabsByContent(string pageName, int contentID)
        {
            IList<WidgetTab> tabs = WidgetAccess.GetTabsByContent(pageName, contentID);
            foreach (WidgetTab t in tabs)
                t.Widgets = WidgetAccess.GetWidgetsByTab(t.ID);

            return tabs;
        }

        /// <summary>
        /// Retrieves a list of widget tabs by the given page or user ID.
        /// </summary>
        /// <param name="pageName"></param>
        /// <param name="userID"></param>
        /// <returns></returns>
        public static IList<WidgetTab> GetTabsByUser(string pageName, int userID)
        {
            IList<WidgetTab> tabs = WidgetAccess.GetTabsByUser(pageName, userID);
            foreach (WidgetTab t in tabs)
                t.Widgets = WidgetAccess.GetWidgetsByTab(t.ID);

            return tabs;
        }

        /// <summary>
        /// Gets the widget for the given ID.
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        public static Widget GetWidget(int ID)
        {
            return WidgetAccess.GetWidget(ID);
        }

        /// <summary>
        /// Gets all widgets belonging to the tab.
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        public static IList<Widget> GetWidgetsByTab(int ID)
        {
            return WidgetAccess.GetWidgetsByTab(ID);
        }

        /// <summary>
        /// Inserts a new WidgetTab and its widgets.
        /// </summary>
        /// <returns></returns>
        public static bool Insert(WidgetTab widgetTab)
        {
            return WidgetAccess.Insert(widgetTab);
        }

        /// <summary>
        /// Inserts a new Widget.
        /// </summary>
        /// <param name="widget"></param>
        /// <returns></returns>
        public static bool Insert(Widget widget)
        {
            return WidgetAccess.Insert(widget);
        }

        /// <summary>
        /// Updates the widget tab and its widgets.
        /// </summary>
        /// <param name="widgetTab"></param>
        public static bool Update(WidgetTab widgetTab)
        {
            return WidgetAccess.Update(widgetTab);
        }

        /// <summary>
        /// Updates a widget.
        /// </summary>
        /// <param name="widget"></param>
        /// <returns></returns>
        public static bool Update(Widget widget)
        {
            return WidgetAccess.Update(widget);
        }
    }
}
