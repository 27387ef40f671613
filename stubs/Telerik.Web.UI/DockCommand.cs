// Stand-in for Telerik's dock commands (Telerik.Web.UI control suite; not served by any registry):
// the links in a RadDock's title bar; each posts the dock back with its Name.
using System;
using System.Collections.Generic;

namespace Telerik.Web.UI
{
    public class DockCommand
    {
        public string Name { get; set; }
        public string Text { get; set; }
    }

    public class DockCloseCommand : DockCommand
    {
        public DockCloseCommand()
        {
            Name = "Close";
            Text = "Close";
        }
    }

    public class DockExpandCollapseCommand : DockCommand
    {
        public DockExpandCollapseCommand()
        {
            Name = "ExpandCollapse";
            Text = "Expand/Collapse";
        }
    }

    public class DockCommandEventArgs : EventArgs
    {
        public DockCommandEventArgs(DockCommand command)
        {
            Command = command;
        }

        public DockCommand Command { get; private set; }
    }

    public delegate void DockCommandEventHandler(object sender, DockCommandEventArgs e);
}
