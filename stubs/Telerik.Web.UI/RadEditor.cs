// Stand-in for Telerik's RadEditor (Telerik.Web.UI control suite; not served by any registry):
// the editable area is a textarea of HTML; Content is what was set or posted. The textarea itself is
// not posted: on each input or change its text goes URI-encoded into a hidden field (so no request
// validation trips on the HTML), and the server decodes it. Posted content passes
// the enabled filters (RemoveScripts drops script elements) and the Word clean-up of
// StripFormattingOptions; the RadEditorStatistics module shows the word and character count.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace Telerik.Web.UI
{
    [Flags]
    public enum EditModes { Design = 1, Html = 2, Preview = 4, All = 7 }

    [Flags]
    public enum EditorFilters { None = 0, RemoveScripts = 1, OptimizeSpans = 2, DefaultFilters = 3 }

    [Flags]
    public enum EditorStripFormattingOptions { None = 0, MSWordRemoveAll = 1 }

    public class EditorModule
    {
        public string Name { get; set; }
    }

    public class EditorCssFile
    {
        public EditorCssFile(string value)
        {
            Value = value;
        }

        public string Value { get; set; }
    }

    public class EditorContextMenu
    {
        public bool Enabled { get; set; }
        public string TagName { get; set; }
    }

    [ValidationProperty("Content")]
    public class RadEditor : WebControl, IPostBackDataHandler
    {
        private static readonly Regex _script = new Regex(@"<script\b[^>]*>.*?</script\s*>|<script\b[^>]*/>", RegexOptions.IgnoreCase | RegexOptions.Singleline);
        private static readonly Regex[] _word =
        {
            new Regex(@"<!--\[if[^\]]*\]>.*?<!\[endif\]-->", RegexOptions.IgnoreCase | RegexOptions.Singleline),
            new Regex(@"</?o:p\b[^>]*>", RegexOptions.IgnoreCase),
            new Regex(@"\s+class=(""Mso[^""]*""|Mso\w*)", RegexOptions.IgnoreCase),
            new Regex(@"\s+style=""[^""]*mso-[^""]*""", RegexOptions.IgnoreCase)
        };
        private static readonly Regex _tag = new Regex(@"<[^>]*>");

        public RadEditor()
            : base(HtmlTextWriterTag.Div)
        {
            ContentFilters = EditorFilters.DefaultFilters;
            EditModes = EditModes.All;
            Modules = new List<EditorModule>();
            CssFiles = new List<EditorCssFile>();
            ContextMenus = new List<EditorContextMenu>();
        }

        public event EventHandler TextChanged;

        public string Content
        {
            get { return (string)ViewState["Content"] ?? string.Empty; }
            set { ViewState["Content"] = value; }
        }

        /// <summary>
        /// EnableEmbeddedSkins is ignored in this stub, which sends no skin stylesheet, only the
        /// skin's class name; Telerik's RadEditor loads the embedded skin's styles.
        /// </summary>
        public bool EnableEmbeddedSkins { get; set; }
        public string Skin { get; set; }
        /// <summary>
        /// ToolsFile is never read here and no toolbar is rendered, unlike Telerik's RadEditor,
        /// which builds its toolbar from that file.
        /// </summary>
        public string ToolsFile { get; set; }
        /// <summary>
        /// EditModes is stored but never read here, so no Design, Html or Preview views appear;
        /// Telerik's RadEditor offers the allowed modes as switchable views.
        /// </summary>
        public EditModes EditModes { get; set; }
        public EditorStripFormattingOptions StripFormattingOptions { get; set; }
        public string Language { get; set; }
        public bool NewLineBr { get; set; }
        public EditorFilters ContentFilters { get; set; }
        public List<EditorModule> Modules { get; private set; }
        /// <summary>
        /// CssFiles are ignored in this stub; Telerik's RadEditor applies them to its content area.
        /// </summary>
        public List<EditorCssFile> CssFiles { get; private set; }
        public List<EditorContextMenu> ContextMenus { get; private set; }

        public void DisableFilter(EditorFilters filter)
        {
            ContentFilters &= ~filter;
        }

        public void EnableFilter(EditorFilters filter)
        {
            ContentFilters |= filter;
        }

        public bool LoadPostData(string postDataKey, NameValueCollection postCollection)
        {
            var posted = postCollection[postDataKey];
            if (posted == null)
                return false;
            posted = Uri.UnescapeDataString(posted);
            // Only RemoveScripts is applied here; OptimizeSpans has no effect in this stub, unlike
            // in Telerik's RadEditor.
            if ((ContentFilters & EditorFilters.RemoveScripts) != 0)
                posted = _script.Replace(posted, string.Empty);
            if ((StripFormattingOptions & EditorStripFormattingOptions.MSWordRemoveAll) != 0)
                posted = _word.Aggregate(posted, (text, word) => word.Replace(text, string.Empty));
            if (posted == Content)
                return false;
            Content = posted;
            return true;
        }

        public void RaisePostDataChangedEvent()
        {
            if (TextChanged != null)
                TextChanged(this, EventArgs.Empty);
        }

        protected override void AddAttributesToRender(HtmlTextWriter writer)
        {
            // The skin's class is rendered besides the control's own, which stays as set.
            var cssClass = CssClass;
            CssClass = string.Join(" ", new[] { "RadEditor", string.IsNullOrEmpty(Skin) ? null : "RadEditor_" + Skin, cssClass }.Where(c => !string.IsNullOrEmpty(c)));
            base.AddAttributesToRender(writer);
            CssClass = cssClass;
        }

        protected override void RenderContents(HtmlTextWriter writer)
        {
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "hidden");
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID);
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID + "_Value");
            writer.AddAttribute(HtmlTextWriterAttribute.Value, Uri.EscapeDataString(Content));
            writer.RenderBeginTag(HtmlTextWriterTag.Input);
            writer.RenderEndTag();

            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID + "_Content");
            var copy = string.Format("document.getElementById('{0}_Value').value = encodeURIComponent(this.value);", ClientID);
            writer.AddAttribute("oninput", copy);
            writer.AddAttribute("onchange", copy);
            writer.AddAttribute(HtmlTextWriterAttribute.Rows, "15");
            writer.AddStyleAttribute(HtmlTextWriterStyle.Width, "100%");
            writer.AddStyleAttribute(HtmlTextWriterStyle.Height, Height.IsEmpty ? "300px" : "100%");
            if (!string.IsNullOrEmpty(Language))
                writer.AddAttribute("lang", Language);
            if (!Enabled)
                writer.AddAttribute(HtmlTextWriterAttribute.ReadOnly, "readonly");
            writer.RenderBeginTag(HtmlTextWriterTag.Textarea);
            // The browser drops one line break after <textarea>; the content's own first line break stays.
            writer.Write("\r\n" + HttpUtility.HtmlEncode(Content));
            writer.RenderEndTag();

            if (Modules.Any(m => m.Name == "RadEditorStatistics"))
            {
                var text = HttpUtility.HtmlDecode(_tag.Replace(Content, " "));
                var words = Regex.Matches(text, @"\S+").Count;
                writer.AddAttribute(HtmlTextWriterAttribute.Class, "reStatistics");
                writer.RenderBeginTag(HtmlTextWriterTag.Div);
                writer.WriteEncodedText(string.Format("Words: {0}  Characters: {1}", words, Regex.Replace(text, @"\s+", " ").Trim().Length));
                writer.RenderEndTag();
            }
        }
    }
}
