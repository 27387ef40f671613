// Stand-in for Telerik's RadDock (Telerik.Web.UI control suite; not served by any registry):
// a box with a title bar of command links and a content container, placed in a RadDockZone.
// A command link posts the dock back: Close closes it, ExpandCollapse toggles Collapsed; either
// raises Command. A DockPositionChanged postback (from the client component, DockScript.cs) brings the
// dock's new place: it is moved there and DockPositionChanged is raised.
// The state (closed, collapsed, tag) is kept in view state; the place is the dock's place in the page.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Telerik.Web.UI
{
    /// <summary>
    /// Draws a div marked data-dock that holds a title bar of command postback links, a hidden
    /// &lt;ClientID&gt;_ClientState field and a content panel. Title, tag, closed and collapsed
    /// live in view state, while zone and index are read from the parent RadDockZone. A postback
    /// either applies a command or, for DockPositionChanged, reads the hidden field and re-parents
    /// the dock through Dock. OnPreRender registers the client component that fills that field.
    /// </summary>
    public class RadDock : WebControl, INamingContainer, IPostBackEventHandler
    {
        private readonly List<DockCommand> _commands = new List<DockCommand>();
        private Panel _contentContainer;

        public RadDock()
            : base(HtmlTextWriterTag.Div)
        {
        }

        public event DockCommandEventHandler Command;
        public event EventHandler DockPositionChanged;

        public string UniqueName
        {
            get { return (string)ViewState["UniqueName"] ?? ID; }
            set { ViewState["UniqueName"] = value; }
        }

        public string Title
        {
            get { return (string)ViewState["Title"] ?? string.Empty; }
            set { ViewState["Title"] = value; }
        }

        public string Tag
        {
            get { return (string)ViewState["Tag"]; }
            set { ViewState["Tag"] = value; }
        }

        public bool Closed
        {
            get { return (bool?)ViewState["Closed"] ?? false; }
            set { ViewState["Closed"] = value; }
        }

        public bool Collapsed
        {
            get { return (bool?)ViewState["Collapsed"] ?? false; }
            set { ViewState["Collapsed"] = value; }
        }

        // The ClientID of the zone the dock is in; empty when it is in none.
        public string DockZoneID
        {
            get
            {
                var zone = Parent as RadDockZone;
                return zone != null ? zone.ClientID : string.Empty;
            }
        }

        // The dock's place among the docks of its zone; -1 when it is in none.
        public int Index
        {
            get
            {
                var zone = Parent as RadDockZone;
                return zone != null ? zone.Docks.IndexOf(this) : -1;
            }
        }

        public DockHandle DockHandle { get; set; }
        public DockMode DockMode { get; set; }
        public string OnClientInitialize { get; set; }
        /// <summary>
        /// Both flags are stored and read nowhere here, so no skin or base stylesheet is ever
        /// registered; in Telerik's RadDock, true flags make the control register its embedded
        /// stylesheets.
        /// </summary>
        public bool EnableEmbeddedBaseStylesheet { get; set; }
        public bool EnableEmbeddedSkins { get; set; }
        public bool AutoPostBack { get; set; }
        /// <summary>
        /// Both flags are stored and read nowhere here. RenderContents always makes command links
        /// post back, whereas in Telerik's RadDock commands post back only when
        /// CommandsAutoPostBack is true.
        /// </summary>
        public bool CommandsAutoPostBack { get; set; }

        public List<DockCommand> Commands
        {
            get { return _commands; }
        }

        public Control ContentContainer
        {
            get
            {
                EnsureChildControls();
                return _contentContainer;
            }
        }

        protected override void CreateChildControls()
        {
            _contentContainer = new Panel { ID = "C", CssClass = "rdContent" };
            Controls.Add(_contentContainer);
        }

        public void ApplyState(DockState state)
        {
            if (!string.IsNullOrEmpty(state.UniqueName))
                UniqueName = state.UniqueName;
            if (state.Title != null)
                Title = state.Title;
            if (state.Tag != null)
                Tag = state.Tag;
            Closed = state.Closed;
            Collapsed = state.Collapsed;
        }

        public DockState GetState()
        {
            return new DockState
            {
                UniqueName = UniqueName,
                DockZoneID = DockZoneID,
                Index = Index,
                Closed = Closed,
                Collapsed = Collapsed,
                Tag = Tag,
                Title = Title
            };
        }

        // Moves the dock to the end of the zone.
        public void Dock(RadDockZone zone)
        {
            zone.Controls.Add(this);
            OnDockPositionChanged(EventArgs.Empty);
        }

        // Moves the dock into the zone at the index (among the zone's docks).
        public void Dock(RadDockZone zone, int index)
        {
            var docks = zone.Docks.Where(d => d != this).ToList();
            var at = index >= 0 && index < docks.Count ? zone.Controls.IndexOf(docks[index]) : zone.Controls.Count;
            if (Parent != null)
                Parent.Controls.Remove(this);
            zone.Controls.AddAt(Math.Min(at, zone.Controls.Count), this);
            OnDockPositionChanged(EventArgs.Empty);
        }

        protected virtual void OnDockPositionChanged(EventArgs e)
        {
            if (DockPositionChanged != null)
                DockPositionChanged(this, e);
        }

        protected virtual void OnCommand(DockCommandEventArgs e)
        {
            if (Command != null)
                Command(this, e);
        }

        public void RaisePostBackEvent(string eventArgument)
        {
            if (eventArgument == "DockPositionChanged")
            {
                ApplyClientState(Page.Request.Form[ClientID + "_ClientState"]);
                return;
            }
            var command = _commands.FirstOrDefault(c => c.Name == eventArgument);
            if (command == null)
                return;
            if (command is DockCloseCommand)
                Closed = true;
            else if (command is DockExpandCollapseCommand)
                Collapsed = !Collapsed;
            OnCommand(new DockCommandEventArgs(command));
        }

        // "zone ClientID|index|closed" as the client component writes it.
        private void ApplyClientState(string state)
        {
            var parts = (state ?? string.Empty).Split('|');
            if (parts.Length < 3)
                return;
            int index;
            int.TryParse(parts[1], out index);
            if (parts[2] == "true")
                Closed = true;
            var zone = parts[0].Length == 0 ? null : FindZone(Page, parts[0]);
            if (zone != null)
                Dock(zone, index);
            else
                OnDockPositionChanged(EventArgs.Empty);
        }

        private static RadDockZone FindZone(Control parent, string clientID)
        {
            foreach (Control child in parent.Controls)
            {
                var zone = child as RadDockZone;
                if (zone != null && zone.ClientID == clientID)
                    return zone;
                zone = FindZone(child, clientID);
                if (zone != null)
                    return zone;
            }
            return null;
        }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            DockScript.Register(this, string.Format("TelerikDocks.dock('{0}', '{1}', '{2}')", ClientID, UniqueID, OnClientInitialize));
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);
            writer.AddAttribute("data-dock", "1");
            if (Closed)
                writer.AddStyleAttribute(HtmlTextWriterStyle.Display, "none");
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            EnsureChildControls();
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "rdTitleBar");
            writer.RenderBeginTag(HtmlTextWriterTag.Div);
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "rdTitle");
            writer.RenderBeginTag(HtmlTextWriterTag.Span);
            writer.WriteEncodedText(Title);
            writer.RenderEndTag();
            foreach (var command in _commands)
            {
                writer.AddAttribute(HtmlTextWriterAttribute.Class, "rd" + command.Name);
                writer.AddAttribute(HtmlTextWriterAttribute.Href, Page.ClientScript.GetPostBackClientHyperlink(this, command.Name, true));
                writer.AddAttribute(HtmlTextWriterAttribute.Title, command.Text);
                writer.RenderBeginTag(HtmlTextWriterTag.A);
                writer.WriteEncodedText(command.Text);
                writer.RenderEndTag();
            }
            writer.RenderEndTag();
            // The client component posts the dock back with DockPositionChanged.
            Page.ClientScript.RegisterForEventValidation(UniqueID, "DockPositionChanged");
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "hidden");
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID + "_ClientState");
            writer.AddAttribute(HtmlTextWriterAttribute.Name, ClientID + "_ClientState");
            writer.RenderBeginTag(HtmlTextWriterTag.Input);
            writer.RenderEndTag();
            if (Collapsed)
                _contentContainer.Style[HtmlTextWriterStyle.Display] = "none";
            else
                _contentContainer.Style.Remove(HtmlTextWriterStyle.Display);
            base.RenderContents(writer);
        }
    }
}
