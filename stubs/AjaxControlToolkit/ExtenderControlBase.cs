// Stand-in for AjaxControlToolkit's ExtenderControlBase (not served by any registry):
// a control that extends another control of the same naming container, named by TargetControlID.
using System;
using System.Web.UI;

namespace AjaxControlToolkit
{
    public abstract class ExtenderControlBase : Control
    {
        public string TargetControlID
        {
            get { return (string)ViewState["TargetControlID"] ?? string.Empty; }
            set { ViewState["TargetControlID"] = value; }
        }

        protected Control FindControlBeside(string id)
        {
            if (string.IsNullOrEmpty(id))
                return null;
            var container = NamingContainer ?? Page;
            return container.FindControl(id);
        }

        protected Control TargetControl
        {
            get
            {
                var target = FindControlBeside(TargetControlID);
                if (target == null)
                    throw new InvalidOperationException(string.Format("The TargetControlID of '{0}' is not valid: no control '{1}'.", ID, TargetControlID));
                return target;
            }
        }
    }
}
