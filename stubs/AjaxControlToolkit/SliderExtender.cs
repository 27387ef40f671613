// Stand-in for AjaxControlToolkit's SliderExtender (not served by any registry):
// renders a range input in place of its target text box; moving it writes the value into the target
// and into the bound control (BoundControlID), whose change event then fires.
using System;
using System.Globalization;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace AjaxControlToolkit
{
    public class SliderExtender : ExtenderControlBase
    {
        public string BoundControlID
        {
            get { return (string)ViewState["BoundControlID"] ?? string.Empty; }
            set { ViewState["BoundControlID"] = value; }
        }

        public double Minimum
        {
            get { return (double?)ViewState["Minimum"] ?? 0; }
            set { ViewState["Minimum"] = value; }
        }

        public double Maximum
        {
            get { return (double?)ViewState["Maximum"] ?? 100; }
            set { ViewState["Maximum"] = value; }
        }

        // The number of values the slider can take (0: any value between Minimum and Maximum).
        public int Steps
        {
            get { return (int?)ViewState["Steps"] ?? 0; }
            set { ViewState["Steps"] = value; }
        }

        // The width of the slider in pixels.
        public int Length
        {
            get { return (int?)ViewState["Length"] ?? 150; }
            set { ViewState["Length"] = value; }
        }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
            ((WebControl)TargetControl).Style["display"] = "none";
        }

        protected override void Render(HtmlTextWriter writer)
        {
            var target = (TextBox)TargetControl;
            var bound = FindControlBeside(BoundControlID);
            double value;
            if (!double.TryParse(target.Text, NumberStyles.Float, CultureInfo.InvariantCulture, out value))
                value = Minimum;

            var step = Steps > 1 ? ((Maximum - Minimum) / (Steps - 1)).ToString(CultureInfo.InvariantCulture) : "any";
            var script = string.Format("document.getElementById('{0}').value=this.value;", target.ClientID);
            if (bound != null)
                script += string.Format("var b=document.getElementById('{0}');if(b){{if('value' in b)b.value=this.value;else b.innerHTML=this.value;}}", bound.ClientID);

            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID);
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "range");
            writer.AddAttribute("min", Minimum.ToString(CultureInfo.InvariantCulture));
            writer.AddAttribute("max", Maximum.ToString(CultureInfo.InvariantCulture));
            writer.AddAttribute("step", step);
            writer.AddAttribute(HtmlTextWriterAttribute.Value, value.ToString(CultureInfo.InvariantCulture));
            writer.AddStyleAttribute(HtmlTextWriterStyle.Width, Length + "px");
            writer.AddAttribute("oninput", script);
            if (bound != null)
                writer.AddAttribute(HtmlTextWriterAttribute.Onchange, script + "if(b)b.dispatchEvent(new Event('change'));");
            writer.RenderBeginTag(HtmlTextWriterTag.Input);
            writer.RenderEndTag();
        }
    }
}
