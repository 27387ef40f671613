// Stand-in for AjaxControlToolkit's ToolkitScriptManager (not served by any registry):
// the page's ScriptManager; the extenders of this stand-in need no scripts of their own.
using System.Web.UI;

namespace AjaxControlToolkit
{
    public class ToolkitScriptManager : ScriptManager
    {
    }
}
