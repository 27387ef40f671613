// SetHandleDock(dock, args): OnClientInitialize of each widget dock (WidgetUIManager). The docks are
// made without a handle of their own (DockHandle.None); a widget's head (WidgetHeadZone, element
// "Handle_" + the dock's id) is its handle. The dock stand-in drags nothing and takes no handle.
function SetHandleDock(dock, args) {
    var handle = document.getElementById('Handle_' + dock.get_id());
    if (handle && dock.set_handle) dock.set_handle(handle);
}
