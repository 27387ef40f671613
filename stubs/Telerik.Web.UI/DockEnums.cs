// Stand-in for Telerik's dock enumerations (Telerik.Web.UI control suite; not served by any registry).
namespace Telerik.Web.UI
{
    // The part of a dock that can be dragged; this stand-in drags nothing.
    public enum DockHandle { None, TitleBar, Grip }

    public enum DockMode { Default, Floating, Docked }
}
