// Stand-in for the client side of Telerik's RadDock and RadDockZone (Telerik.Web.UI control suite; not
// served by any registry). With Microsoft Ajax on the page ($find), each dock and zone is a client
// component: zone.dock(dock, index) moves the dock's element into the zone, dock.set_closed(v) hides it,
// dock.undock() takes it out of its zone, dock.doPostBack(name) posts the dock back with its place
// (zone ClientID|index|closed|collapsed) in the hidden field <dock ClientID>_ClientState.
using System.Web.UI;

namespace Telerik.Web.UI
{
    internal static class DockScript
    {
        private const string Library = @"
window.TelerikDocks = window.TelerikDocks || {
  add: function (c) { var old = Sys.Application.findComponent(c.get_id()); if (old) Sys.Application.removeComponent(old); Sys.Application.addComponent(c); },
  zone: function (id) {
    var el = document.getElementById(id); if (!el) return;
    TelerikDocks.add({ get_id: function () { return id; }, get_element: function () { return el; }, dispose: function () { },
      dock: function (d, index) {
        var docks = []; for (var n = el.firstChild; n; n = n.nextSibling) if (n.getAttribute && n.getAttribute('data-dock') && n !== d.get_element()) docks.push(n);
        el.insertBefore(d.get_element(), index < docks.length ? docks[index] : null); d._save();
      } });
  },
  dock: function (id, uniqueId, onInit) {
    var el = document.getElementById(id); if (!el) return;
    var state = document.getElementById(id + '_ClientState'), closed = false;
    var d = { get_id: function () { return id; }, get_element: function () { return el; }, dispose: function () { },
      get_closed: function () { return closed; },
      set_closed: function (v) { closed = v; el.style.display = v ? 'none' : ''; d._save(); },
      undock: function () { if (el.parentNode) el.parentNode.removeChild(el); d._save(); },
      doPostBack: function (name) { d._save(); __doPostBack(uniqueId, name); },
      _save: function () {
        var zone = el.parentNode && el.parentNode.getAttribute && el.parentNode.getAttribute('data-dockzone') ? el.parentNode : null, index = -1;
        if (zone) { index = 0; for (var n = zone.firstChild; n && n !== el; n = n.nextSibling) if (n.getAttribute && n.getAttribute('data-dock')) index++; }
        state.value = (zone ? zone.id : '') + '|' + index + '|' + closed;
      } };
    TelerikDocks.add(d);
    if (onInit && typeof window[onInit] === 'function') window[onInit](d, null);
  }
};";

        // Registers the component for the control (once per request; async postbacks run it again).
        public static void Register(Control control, string call)
        {
            ScriptManager.RegisterStartupScript(control, typeof(DockScript), "library", Library, true);
            ScriptManager.RegisterStartupScript(control, typeof(DockScript), control.ClientID,
                "if (window.Sys && Sys.Application) " + call + ";", true);
        }
    }
}
