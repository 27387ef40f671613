// Stand-in for Telerik's RadDockZone (Telerik.Web.UI control suite; not served by any registry):
// a column (a div) that holds RadDocks in order; on the client a component that docks a dock
// (DockScript.cs).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Telerik.Web.UI
{
    public class RadDockZone : WebControl
    {
        public RadDockZone()
            : base(HtmlTextWriterTag.Div)
        {
        }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            DockScript.Register(this, string.Format("TelerikDocks.zone('{0}')", ClientID));
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            base.AddAttributesToRender(writer);
            writer.AddAttribute("data-dockzone", "1");
        }

        public List<RadDock> Docks
        {
            get { return Controls.OfType<RadDock>().ToList(); }
        }
    }
}
