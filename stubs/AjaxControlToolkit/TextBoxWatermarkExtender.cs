// Stand-in for AjaxControlToolkit's TextBoxWatermarkExtender (not served by any registry):
// shows WatermarkText in its empty target text box (as the box's placeholder).
using System;
using System.Web.UI.WebControls;

namespace AjaxControlToolkit
{
    public class TextBoxWatermarkExtender : ExtenderControlBase
    {
        public string WatermarkText
        {
            get { return (string)ViewState["WatermarkText"] ?? string.Empty; }
            set { ViewState["WatermarkText"] = value; }
        }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            ((WebControl)TargetControl).Attributes["placeholder"] = WatermarkText;
        }
    }
}
