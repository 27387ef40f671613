namespace Sysazo.Incentive.Web.UI.Base
{
    /// <summary>
    /// The dock that WidgetUIManager builds around each widget.
    /// </summary>
    public class IncentiveRadDock : Telerik.Web.UI.RadDock
    {
    }
}
