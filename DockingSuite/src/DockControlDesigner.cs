using System;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms.Design;

namespace DockingSuite
{
    /// <summary>
    /// Implements the custom designer for the DockControl class.
    /// </summary>
    class DockControlDesigner : ParentControlDesigner
    {
        private DockControl dockControl = null;

        public DockControlDesigner()
        { 
        }

        /// <summary>
        /// Allow selection of the interior component.
        /// </summary>
        public override SelectionRules SelectionRules
        {
            get { return SelectionRules.None; }
        }

        /// <summary>
        /// Be owned by a DockPanel.
        /// </summary>
        public override bool CanBeParentedTo(IDesigner parentDesigner)
        {
            return (parentDesigner.Component is DockPanel);
        }

        /// <summary>
        /// Set up the designer to handle selection events.
        /// </summary>
        public override void Initialize(IComponent component)
        {
            base.Initialize(component);
            dockControl = (DockControl)component;
            ISelectionService selSvc =
                (ISelectionService)GetService(typeof(ISelectionService));
            selSvc.SelectionChanged +=
                new EventHandler(OnSelectionChanged);           
        }

        /// <summary>
        /// Invalidate so that the back color can be redrawn.
        /// </summary>
        private void OnSelectionChanged(object sender, EventArgs e)
        {
            // Interested in knowing when this control is being 
            // de-selected so we can clear the bg.
            ISelectionService selSvc =
                (ISelectionService)GetService(typeof(ISelectionService));
            ICollection selected = selSvc.GetSelectedComponents();
            if (dockControl.AreWeSelected)
            {
                foreach (IComponent comp in selected)
                    if (comp == dockControl)
                        return;
                dockControl.AreWeSelected = false;
                ((DockPanel)dockControl.Parent).Invalidate();
            }
            else
            {
                foreach (IComponent comp in selected)
                    if (comp == dockControl)
                    {
                        dockControl.AreWeSelected = true;
                        ((DockPanel)dockControl.Parent).Invalidate();
                        break;
                    }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                ISelectionService selSvc =
                    (ISelectionService)GetService(typeof(ISelectionService));
                selSvc.SelectionChanged -=
                    new EventHandler(OnSelectionChanged);
            }
            base.Dispose(disposing);
        }
    }
}
