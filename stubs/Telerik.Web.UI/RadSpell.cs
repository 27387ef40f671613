// Stand-in for Telerik's RadSpell (Telerik.Web.UI control suite; not served by any registry):
// turns on the browser's own spell check for the control it checks (ControlToCheck).
using System;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Telerik.Web.UI
{
    public class RadSpell : Control
    {
        public string ControlToCheck
        {
            get { return (string)ViewState["ControlToCheck"] ?? string.Empty; }
            set { ViewState["ControlToCheck"] = value; }
        }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            var target = string.IsNullOrEmpty(ControlToCheck) ? null : (NamingContainer ?? Page).FindControl(ControlToCheck) as WebControl;
            if (target != null)
                target.Attributes["spellcheck"] = "true";
        }
    }
}
