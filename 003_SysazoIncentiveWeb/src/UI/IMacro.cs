using Sysazo.Incentive.Model;

namespace Sysazo.Incentive.Web.UI
{
    /// <summary>
    /// A macro that MacroManager runs on a content before it is shown.
    /// </summary>
    public interface IMacro
    {
        /// <summary>
        /// Renders the macro on the content and changes its values where required.
        /// </summary>
        void Render(Content currentContent);
    }
}
