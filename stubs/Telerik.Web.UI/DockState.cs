// Stand-in for Telerik's DockState (Telerik.Web.UI control suite; not served by any registry):
// the saved state of a RadDock; ToString gives the text that Deserialize reads back.
using System.Web.Script.Serialization;

namespace Telerik.Web.UI
{
    public class DockState
    {
        public DockState()
        {
            UniqueName = string.Empty;
            DockZoneID = string.Empty;
        }

        public string UniqueName { get; set; }
        public string DockZoneID { get; set; }
        public int Index { get; set; }
        public bool Closed { get; set; }
        public bool Collapsed { get; set; }
        public string Tag { get; set; }
        public string Title { get; set; }

        // An empty or missing text gives a fresh state.
        public static DockState Deserialize(string text)
        {
            if (string.IsNullOrEmpty(text))
                return new DockState();
            return new JavaScriptSerializer().Deserialize<DockState>(text);
        }

        public override string ToString()
        {
            return new JavaScriptSerializer().Serialize(this);
        }
    }
}
