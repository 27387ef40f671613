// Stand-in for Telerik's RadDockLayout and DockLayoutEventArgs (Telerik.Web.UI control suite; not
// served by any registry). LoadDockLayout is raised when the page's Init is complete: the handler fills
// Positions (UniqueName -> zone ClientID) and Indices, and the docks of the page are moved there.
// SaveDockLayout is raised once the page's state is saved, with the docks' current places;
// GetRegisteredDocksState gives the state of each dock of the page.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;

namespace Telerik.Web.UI
{
    public class DockLayoutEventArgs : EventArgs
    {
        public DockLayoutEventArgs()
        {
            Positions = new Dictionary<string, string>();
            Indices = new Dictionary<string, int>();
        }

        public Dictionary<string, string> Positions { get; private set; }
        public Dictionary<string, int> Indices { get; private set; }
    }

    public delegate void DockLayoutEventHandler(object sender, DockLayoutEventArgs e);

    public class RadDockLayout : Control
    {
        public event DockLayoutEventHandler LoadDockLayout;
        public event DockLayoutEventHandler SaveDockLayout;

        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
            Page.InitComplete += Page_InitComplete;
            Page.SaveStateComplete += Page_SaveStateComplete;
        }

        public List<DockState> GetRegisteredDocksState()
        {
            return Find<RadDock>(Page).Select(d => d.GetState()).ToList();
        }

        private void Page_InitComplete(object sender, EventArgs e)
        {
            var args = new DockLayoutEventArgs();
            if (LoadDockLayout != null)
                LoadDockLayout(this, args);

            var zones = Find<RadDockZone>(Page).ToList();
            var docks = Find<RadDock>(Page).Where(d => args.Positions.ContainsKey(d.UniqueName)).ToList();
            // Docks are placed in the order of their indices, so each lands where its index says.
            foreach (var dock in docks.OrderBy(d => args.Indices.ContainsKey(d.UniqueName) ? args.Indices[d.UniqueName] : int.MaxValue))
            {
                var zone = zones.FirstOrDefault(z => z.ClientID == args.Positions[dock.UniqueName] || z.ID == args.Positions[dock.UniqueName]);
                if (zone != null)
                    dock.Dock(zone, args.Indices.ContainsKey(dock.UniqueName) ? args.Indices[dock.UniqueName] : int.MaxValue);
            }
        }

        private void Page_SaveStateComplete(object sender, EventArgs e)
        {
            var args = new DockLayoutEventArgs();
            foreach (var dock in Find<RadDock>(Page))
            {
                args.Positions[dock.UniqueName] = dock.DockZoneID;
                args.Indices[dock.UniqueName] = dock.Index;
            }
            if (SaveDockLayout != null)
                SaveDockLayout(this, args);
        }

        private static IEnumerable<T> Find<T>(Control parent) where T : Control
        {
            foreach (Control child in parent.Controls)
            {
                if (child is T)
                    yield return (T)child;
                foreach (var inner in Find<T>(child))
                    yield return inner;
            }
        }
    }
}
