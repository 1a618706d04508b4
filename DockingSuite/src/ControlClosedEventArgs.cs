using System;

namespace DockingSuite
{
    /// <summary>
    /// Tells how a DockControl was closed.
    /// </summary>
    public enum CloseAction
    {
        /// <summary>The panel holding the control was closed and removed from its DockHost.</summary>
        RemovedFromHost,
        /// <summary>The floating form holding the control was closed (hidden).</summary>
        FloatingFormClosed
    }

    /// <summary>
    /// The arguments of the DockControl.Closed event.
    /// </summary>
    public class ControlClosedEventArgs : EventArgs
    {
        private CloseAction closeAction;

        public ControlClosedEventArgs(CloseAction closeAction)
        {
            this.closeAction = closeAction;
        }

        /// <summary>
        /// How the control was closed.
        /// </summary>
        public CloseAction CloseAction
        {
            get { return closeAction; }
        }
    }
}
