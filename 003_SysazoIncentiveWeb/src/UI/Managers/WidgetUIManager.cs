/*
 * Turns a per-type widget catalogue read from App_Data\settings\widgets.xml into Telerik RadDock
 * controls on Web Forms pages and keeps their stored rows in step through WidgetManager. The
 * catalogue is parsed once for each type string, cached in the ASP.NET cache with a dependency on
 * the XML file, and used as a lookup for names, descriptions and the user control to load. A
 * placed widget is a Sysazo.Incentive.Model.Widget row whose WidgetID names a catalogue entry;
 * CreateRadDock joins the two and stores the row ID in the dock's Tag. SaveDockLayout and
 * LoadDockLayout later read that Tag and stored state back.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Xml;
using Sysazo.Incentive.Collections;
using Sysazo.Incentive.Logic;
using Sysazo.Incentive.Model;
using Sysazo.Incentive.Web.UI.Base;

namespace Sysazo.Incentive.Web.UI.Managers
{
    /// <summary>
    /// Each instance serves one widget type; read-only mode leaves out close and collapse commands
    /// and client-side handle setup.
    /// </summary>
    public class WidgetUIManager
    {
        /// <summary>
        /// Catalogue entries keyed by their XML id; this is the dictionary held in the cache, not a
        /// copy.
        /// </summary>
        private Dictionary<string, Widget> _widgets;
        private bool _readOnly;
        private string _type;

        public WidgetUIManager(string type)
        {
            _type = type;
            // The cache key includes the type, so each type gets its own entry, for example
            // "incentivewidgets_dashboard" for type "dashboard".
            if (System.Web.HttpContext.Current.Cache[string.Format("incentivewidgets_{0}", _type)] == null)
            {
                PopulateList();
            }
            // Read again from the cache because PopulateList stores its result there; if the entry
            // is missing, an empty dictionary keeps later lookups from failing.
            _widgets = (Dictionary<string, Widget>)System.Web.HttpContext.Current.Cache[string.Format("incentivewidgets_{0}", _type)];
            if (_widgets == null)
            {
                _widgets = new Dictionary<string, Widget>();
            }
        }

        /// <summary>
        /// The base constructor runs first, so the catalogue is loaded before the read-only flag is
        /// set.
        /// </summary>
        public WidgetUIManager(string type, bool readOnly)
            : this(type)
        {
            _readOnly = readOnly;
        }

        public Dictionary<string, Widget> Widgets
        {
            get { return _widgets; }
        }

        /// <summary>
        /// Returns one page of catalogue entries in dictionary order. With 15 entries, page size 10
        /// and index 1: start 10, 20 &gt; 14, so size is 10 - (20 - 15) = 5 and GetRange(10, 5) is
        /// returned.
        /// </summary>
        public PagedList<Widget> PagedWidgets(int pageSize, int pageIndex)
        {
            List<Widget> widgetTabTitles = new List<Widget>(_widgets.Values);
            int widgetCount = _widgets.Count;
            int startIndex = pageSize * pageIndex;
            int currentSize = startIndex + pageSize > widgetCount - 1 ? pageSize - (startIndex + pageSize - widgetCount) : pageSize;
            return new PagedList<Widget>(widgetTabTitles.GetRange(startIndex, currentSize), pageIndex, pageSize, widgetCount);
        }

        /// <summary>
        /// Returns null for an unknown ID rather than throwing; CreateRadDock relies on this to
        /// decide whether to return a dock.
        /// </summary>
        public Widget Get(string ID)
        {
            if (_widgets.ContainsKey(ID))
            {
                return _widgets[ID];
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Looks up the name under the lowercase two-letter code of the current UI culture, for
        /// example "de", and otherwise falls back to "en", which must then exist in the entry.
        /// </summary>
        public string GetName(string ID)
        {
            if (_widgets.ContainsKey(ID))
            {
                if (_widgets[ID].Name.ContainsKey(System.Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLower()))
                {
                    return _widgets[ID].Name[System.Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLower()];
                }
                else
                {
                    return _widgets[ID].Name["en"];
                }
            }
            else
            {
                return "Unknown";
            }
        }

        /// <summary>
        /// Uses the same culture and "en" fallback as GetName, but reads the description map filled
        /// from each language element's description attribute.
        /// </summary>
        public string GetDescription(string ID)
        {
            if (_widgets.ContainsKey(ID))
            {
                if (_widgets[ID].Description.ContainsKey(System.Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLower()))
                {
                    return _widgets[ID].Description[System.Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLower()];
                }
                else
                {
                    return _widgets[ID].Description["en"];
                }
            }
            else
            {
                return "Unknown";
            }
        }

        /// <summary>
        /// Builds a dock for an already stored widget row: the serialized state restores position
        /// and collapse, the ID becomes "widget" plus the row ID, and the Tag keeps the bare row ID
        /// for SaveDockLayout and AddDock to parse.
        /// </summary>
        public IncentiveRadDock CreateRadDock(Sysazo.Incentive.Model.Widget widget, System.Web.UI.Page currentPage, string errorMessage)
        {
            IncentiveRadDock radDock = new IncentiveRadDock();
            Telerik.Web.UI.DockState state = Telerik.Web.UI.DockState.Deserialize(widget.State);
            radDock.ApplyState(state);
            radDock.ID = String.Format("widget{0}", widget.ID);
            radDock.CssClass = "widget";
            radDock.EnableEmbeddedBaseStylesheet = false;
            radDock.EnableEmbeddedSkins = false;
            radDock.DockHandle = Telerik.Web.UI.DockHandle.None;
            // Commands and the client init handler are added only when editable.
            if (!_readOnly)
            {
                radDock.OnClientInitialize = "SetHandleDock";
                radDock.Commands.Add(new Telerik.Web.UI.DockCloseCommand());
                radDock.Commands.Add(new Telerik.Web.UI.DockExpandCollapseCommand());
            }
            radDock.DockMode = Telerik.Web.UI.DockMode.Docked;
            radDock.Tag = widget.ID.ToString();
            WidgetControlBase control;
            // The row's WidgetID is the catalogue key; the row's own ID is the stored record
            // number.
            Widget currentWidget = Get(widget.WidgetID);
            if (widget != null && currentWidget != null)
            {
                // A non-empty errorMessage skips loading the user control and shows the message
                // inside a plain WidgetControlBase instead.
                if (String.IsNullOrEmpty(errorMessage))
                {
                    try
                    {
                        control = currentPage.LoadControl(currentWidget.Control) as WidgetControlBase;
                    }
                    catch (Exception ex)
                    {
                        radDock.ContentContainer.Controls.Add(new System.Web.UI.LiteralControl(ex.Message));
                        return radDock;
                    }
                    // The as cast yields null when the loaded control does not derive from
                    // WidgetControlBase.
                    if (control == null)
                    {
                        radDock.ContentContainer.Controls.Add(new System.Web.UI.LiteralControl(String.Format("[Widget: {0}]<br />The widget control must inherit from WidgetControlBase.", currentWidget.ID)));
                        return radDock;
                    }
                }
                else
                {
                    control = new WidgetControlBase();
                    control.Controls.Add(new System.Web.UI.LiteralControl(errorMessage));
                }
                // Passes the row ID, catalogue key, saved configuration, read-only flag and
                // collapse state to the control before it joins the dock.
                control.WidgetID = widget.ID.ToString();
                control.WidgetName = widget.WidgetID;
                control.WidgetConfiguration = widget.Configuration;
                control.ReadOnly = _readOnly;
                control.Collapsed = radDock.Collapsed;
                radDock.ContentContainer.Controls.Add(control);
            }
            // A widget that is no longer in the catalogue yields null, so callers skip it.
            if (currentWidget == null)
            {
                return null;
            }
            return radDock;
        }

        /// <summary>
        /// Creates and stores a new widget row with empty state, then builds its dock. The
        /// catalogue check comes before WidgetManager.Insert, so an unknown ID never creates a row.
        /// </summary>
        public IncentiveRadDock CreateRadDock(string widgetID, int tabID, System.Web.UI.Page currentPage, string errorMessage, AttributeDictionary attributes)
        {
            Sysazo.Incentive.Model.Widget widget = new Sysazo.Incentive.Model.Widget();
            widget.WidgetID = widgetID;
            widget.WidgetTabID = tabID;
            if (attributes != null)
            {
                // Without attributes the Configuration keeps whatever the model's constructor
                // gives it.
                widget.Configuration = attributes;
            }
            widget.State = string.Empty;
            if (Get(widgetID) == null)
            {
                return null;
            }
            WidgetManager.Insert(widget);
            return CreateRadDock(widget, currentPage, errorMessage);
        }

        /// <summary>
        /// Turns on postback for moves and commands and registers both dock events as async
        /// triggers, so dragging, closing or collapsing refreshes the panel through an async
        /// postback.
        /// </summary>
        public Telerik.Web.UI.RadDock CreateSaveStateTrigger(Telerik.Web.UI.RadDock dock, System.Web.UI.UpdatePanel panel)
        {
            dock.AutoPostBack = true;
            dock.CommandsAutoPostBack = true;
            System.Web.UI.AsyncPostBackTrigger trigg = new System.Web.UI.AsyncPostBackTrigger();
            trigg.ControlID = dock.ID;
            trigg.EventName = "DockPositionChanged";
            panel.Triggers.Add(trigg);
            trigg = new System.Web.UI.AsyncPostBackTrigger();
            trigg.ControlID = dock.ID;
            trigg.EventName = "Command";
            panel.Triggers.Add(trigg);
            return dock;
        }

        /// <summary>
        /// Creates and stores a tab; UserID and ContentID are set only when given, otherwise they
        /// keep the model's defaults.
        /// </summary>
        public WidgetTab CreateTab(string tabName, int tabIndex, int columns, string pageName, int? userID, int? contentID)
        {
            WidgetTab tab = new WidgetTab();
            tab.TabName = tabName;
            tab.TabOrder = tabIndex;
            tab.Columns = columns;
            if (userID.HasValue)
            {
                tab.UserID = userID.Value;
            }
            if (contentID.HasValue)
            {
                tab.ContentID = contentID.Value;
            }
            tab.PageName = pageName;
            WidgetManager.Insert(tab);
            return tab;
        }

        /// <summary>
        /// Each dock state's Tag must be a numeric row ID. A state whose row is in the list and not
        /// closed gets its serialized state saved; a closed state or one with no matching row is
        /// deleted. For example, a closed dock tagged "42" deletes row 42.
        /// </summary>
        public void SaveDockLayout(List<Telerik.Web.UI.DockState> dockStates, IList<Sysazo.Incentive.Model.Widget> widgets)
        {
            Sysazo.Incentive.Model.Widget w = null;
            foreach (Telerik.Web.UI.DockState state in dockStates)
            {
                w = FindWidget(Convert.ToInt32(state.Tag), widgets);
                if (w != null && !state.Closed)
                {
                    w.State = state.ToString();
                    WidgetManager.Update(w);
                }
                else
                {
                    WidgetManager.DeleteWidget(Convert.ToInt32(state.Tag));
                }
            }
        }

        /// <summary>
        /// Feeds the stored index and zone ID of each widget, keyed by the dock's UniqueName, into
        /// the layout event so the docks return to their saved places.
        /// </summary>
        public void LoadDockLayout(Telerik.Web.UI.DockLayoutEventArgs layoutEvent, IList<Sysazo.Incentive.Model.Widget> widgets)
        {
            Telerik.Web.UI.DockState deserializedState;
            foreach (Sysazo.Incentive.Model.Widget w in widgets)
            {
                deserializedState = Telerik.Web.UI.DockState.Deserialize(w.State);
                layoutEvent.Indices[deserializedState.UniqueName] = deserializedState.Index;
                layoutEvent.Positions[deserializedState.UniqueName] = deserializedState.DockZoneID;
            }

        }

        /// <summary>
        /// Registers a script that runs once on the next client load (it removes its own handler),
        /// closes and undocks the dock, moves its element into the panel and posts a
        /// DockPositionChanged event.
        /// </summary>
        public void CloseDock(System.Web.UI.UpdatePanel panel, Type type, string dockClientID)
        {
            System.Web.UI.ScriptManager.RegisterStartupScript(panel,
                type,
                "RemoveDock",
                @"
                function _removeDock() { 
                    Sys.Application.remove_load(_removeDock);
                    $find('" + dockClientID + @"').set_closed(true);
                    $find('" + dockClientID + @"').undock();
                    $get('" + panel.ClientID + @"').appendChild($get('" + dockClientID + @"'));
                    $find('" + dockClientID + @"').doPostBack('DockPositionChanged');
                };
                Sys.Application.add_load(_removeDock);",
                true);
        }

        /// <summary>
        /// Same as the full overload with the client-side docking script included.
        /// </summary>
        public IncentiveRadDock AddDock(System.Web.UI.UpdatePanel panel, Telerik.Web.UI.RadDockZone zone, string widgetID, int tabID, System.Web.UI.Page currentPage, AttributeDictionary attributes)
        {
            return AddDock(panel, zone, widgetID, tabID, currentPage, attributes, false);
        }

        /// <summary>
        /// Creates and stores the widget, adds its dock to the panel, wires the save triggers, and
        /// by default docks it client-side at index 0 of the zone.
        /// </summary>
        public IncentiveRadDock AddDock(System.Web.UI.UpdatePanel panel, Telerik.Web.UI.RadDockZone zone, string widgetID, int tabID, System.Web.UI.Page currentPage, AttributeDictionary attributes, bool excludeScript)
        {
            IncentiveRadDock dock = null;
            // Returns null without touching the panel when the ID is not in the catalogue.
            dock = CreateRadDock(widgetID, tabID, currentPage, "", attributes);
            if (dock == null)
            {
                return null;
            }
            try
            {
                panel.ContentTemplateContainer.Controls.Add(dock);
            }
            catch (Exception ex)
            {
                // If adding the control fails, the row just inserted by CreateRadDock is deleted
                // via the Tag before the exception is rethrown.
                if (!String.IsNullOrEmpty(dock.Tag))
                {
                    WidgetManager.DeleteWidget(Convert.ToInt32(dock.Tag));
                }
                panel.ContentTemplateContainer.Controls.Remove(dock);
                throw ex;
            }
            CreateSaveStateTrigger(dock, panel);
            if (!excludeScript)
            {
                // The script docks at position 0 and then posts DockPositionChanged.
                System.Web.UI.ScriptManager.RegisterStartupScript(dock,
                    dock.GetType(),
                    "AddDock",
                    @"
                function _addDock() { 
                    Sys.Application.remove_load(_addDock);
                    $find('" + zone.ClientID + @"').dock($find('" + dock.ClientID + @"'), 0);
                    $find('" + dock.ClientID + @"').doPostBack('DockPositionChanged');
                };
                Sys.Application.add_load(_addDock);",
                    true);
            }
            return dock;
        }

        /// <summary>
        /// Adds several catalogue widgets at once, docking each on the server instead of by script
        /// and skipping unknown IDs.
        /// </summary>
        public void AddDocks(System.Web.UI.UpdatePanel panel, Telerik.Web.UI.RadDockZone zone, IList<string> widgetsID, int tabID, System.Web.UI.Page currentPage)
        {
            Telerik.Web.UI.RadDock dock = null;
            foreach (string id in widgetsID)
            {
                dock = CreateRadDock(id, tabID, currentPage, "", null);
                if (dock == null)
                {
                    continue;
                }
                panel.ContentTemplateContainer.Controls.Add(dock);
                CreateSaveStateTrigger(dock, panel);
                dock.Dock(zone);
            }
        }

        /// <summary>
        /// Linear search returning the first widget with the given row ID, or null.
        /// </summary>
        private Sysazo.Incentive.Model.Widget FindWidget(int ID, IList<Sysazo.Incentive.Model.Widget> widgets)
        {
            foreach (Sysazo.Incentive.Model.Widget w in widgets)
            {
                if (w.ID == ID)
                {
                    return w;
                }
            }
            return null;
        }

        /// <summary>
        /// Builds the catalogue only when the cache lacks this type's entry. If the XML cannot be
        /// loaded, the error is logged and the empty document yields an empty catalogue, which is
        /// still cached.
        /// </summary>
        private void PopulateList()
        {
            XmlDocument widgetXml;
            Widget widget;
            Dictionary<string, Widget> tempWidget = new Dictionary<string, Widget>();
            if (HttpContext.Current.Cache[string.Format("incentivewidgets_{0}", _type)] == null)
            {
                widgetXml = new XmlDocument();
                int defaultValue, visibleValue;
                try
                {   
                    widgetXml.Load(String.Format("{0}App_Data\\settings\\widgets.xml",System.Web.HttpRuntime.AppDomainAppPath));
                }
                catch (Exception ex)
                {
                    LoggingManager.Log("Unable to open widgets.xml", ex);
                }
                foreach (XmlElement xmlWidget in widgetXml.SelectNodes("//widget"))
                {
                    // Only enabled entries whose type attribute contains this type as a substring
                    // are taken.
                    if (xmlWidget.GetAttribute("enable") == "1" && (xmlWidget.GetAttribute("type").IndexOf(_type) != -1))
                    {
                        widget = new Widget();
                        // A missing or non-numeric visible or default attribute leaves 0 and so
                        // false; any other integer becomes true.
                        Int32.TryParse(xmlWidget.GetAttribute("visible"), out visibleValue);
                        // The default flag comes from an attribute named after the type, for
                        // example "defaultdashboard".
                        Int32.TryParse(xmlWidget.GetAttribute(string.Format("default{0}", _type)), out defaultValue);
                        widget.ID = xmlWidget.GetAttribute("id");
                        widget.Control = xmlWidget.GetAttribute("control");
                        widget.IsDefault = Convert.ToBoolean(defaultValue);
                        widget.Visible = Convert.ToBoolean(visibleValue);
                        widget.Type = xmlWidget.GetAttribute("type");
                        widget.Name = new Dictionary<string, string>();
                        widget.Description = new Dictionary<string, string>();
                        // Each child element gives one language entry: the element text as name
                        // and its description attribute as description, keyed by its lang
                        // attribute.
                        foreach (XmlElement element in xmlWidget.ChildNodes)
                        {
                            widget.Name.Add(element.GetAttribute("lang"), element.InnerText);
                            widget.Description.Add(element.GetAttribute("lang"), element.GetAttribute("description"));
                        }
                        // Dictionary.Add throws on a repeated key, so ids must be unique within a
                        // type and each lang must appear once per widget.
                        tempWidget.Add(widget.ID, widget);
                    }
                }
                // The file dependency drops the entry whenever widgets.xml changes, and
                // NotRemovable keeps it from being evicted otherwise.
                HttpContext.Current.Cache.Insert(string.Format("incentivewidgets_{0}", _type), tempWidget, new System.Web.Caching.CacheDependency(String.Format("{0}App_Data\\settings\\widgets.xml", System.Web.HttpRuntime.AppDomainAppPath)), System.Web.Caching.Cache.NoAbsoluteExpiration, System.Web.Caching.Cache.NoSlidingExpiration, System.Web.Caching.CacheItemPriority.NotRemovable, null);
            }
            _widgets = (Dictionary<string, Widget>)System.Web.HttpContext.Current.Cache[string.Format("incentivewidgets_{0}", _type)];
        }
    }

    /// <summary>
    /// One catalogue entry from widgets.xml, separate from the stored model widget that records
    /// placement.
    /// </summary>
    public class Widget
    {
        public string ID { get; set; }
        /// <summary>
        /// Keyed by two-letter language code, the form GetName looks up.
        /// </summary>
        public Dictionary<string, string> Name { get; set; }
        public Dictionary<string, string> Description { get; set; }
        public string Control { get; set; }
        public bool IsDefault { get; set; }
        public bool Visible { get; set; }
        public string Type { get; set; }

        public Widget() { }
        public Widget(string id, Dictionary<string, string> name, Dictionary<string, string> description, string control, bool isDefault, bool visible, string type)
        {
            ID = id;
            Name = name;
            Description = description;
            Control = control;
            IsDefault = isDefault;
            Visible = visible;
            Type = type;
        }
    }
}
