using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace DockingSuite
{
    /// <summary>
    /// The DockControl class is a container class that
    /// holds the controls you want to dock.  All DockControl objects
    /// are designed to be shown only within a DockPanel object.
    /// </summary>
    [ToolboxItem(false), DefaultEvent("BeforeFirstShown"),
    Designer(typeof(DockControlDesigner))]
    public class DockControl : ContainerControl
    {
        #region Fields

        // The spot on the panel where the tab sits.
        internal Rectangle TabBounds = Rectangle.Empty;

        // The image that appears on the tab of this control.
        Image tabImage = null;

        // True if we are currently selected in the IDE designer.
        internal bool AreWeSelected = false;

        // Each dock control gets a guid that represents 
        // its identity. 
        Guid guid = Guid.Empty;

        // True if this control has never been shown before.
        private bool shown = false;

        #endregion

        #region Constructors

        /// <summary>
        /// The constructor for DockControl.
        /// </summary>
        public DockControl()
            : base()
        {
            SetStyle(ControlStyles.ResizeRedraw, true);
            this.Text = "Docked Control";

            // create your own identity, rather than relying on
            // shipping code to have a public way to do it
            guid = Guid.NewGuid();
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// This event is fired before this control is shown for the first time
        /// if it is shown in a DockHost.  It will not fire if this control is
        /// shown as the top level of an undocked DockPanel.  Additionally, if
        /// the control is either not in a host or in a tab that is not the selected 
        /// tab in its host, the event will not fire until the DockControl has
        /// received the shown(EnsureVisible()) and is no longer being
        /// hidden.
        /// </summary>
        public event EventHandler BeforeFirstShown;

        internal void OnBeforeFirstShown()
        {
            if (BeforeFirstShown != null && !shown)
                BeforeFirstShown(this, EventArgs.Empty);
            shown = true;
        }

        /// <summary>
        /// This delegate defines the type of event handler you should
        /// implement to receive a ControlClosed event.
        /// </summary>
        /// <param name="sender">The control responsible for triggering the event.</param>
        /// <param name="e">The close status.</param>
        public delegate void ControlClosedEventHandler(object sender, ControlClosedEventArgs e);

        /// <summary>
        /// This event is fired whenever the user tries to close this dock control
        /// or a form containing this dock control.
        /// </summary>
        public event ControlClosedEventHandler Closed;

        internal void OnClosed(ControlClosedEventArgs e)
        {
            if (Closed != null)
                Closed(this, e);
        }

        #endregion

        #region Properties

        /// <summary>
        /// Each DockControl has a unique that identifies its identity.
        /// </summary>
        [Browsable(false)]
        public Guid Guid
        {
            get { return guid; }
            set { guid = value; }
        }

        /// <summary>
        /// The image displayed on the tab associated with this control.
        /// </summary>
        [Category("Appearance")]
        public Image TabImage
        {
            get { return tabImage; }
            set
            {
                tabImage = value;
                if (this.Parent != null)
                {
                    DockPanel panel = (DockPanel)this.Parent;
                    panel.CalculateLayout();
                }
            }
        }

        public override string Text
        {
            get { return base.Text; }
            set
            {
                base.Text = value;
                if (this.Parent != null)
                {
                    DockPanel panel = (DockPanel)this.Parent;
                    panel.CalculateLayout();
                    if (panel.SelectedTab == this)
                    {
                        panel.Invalidate(new Rectangle(0, 0, panel.ClientRectangle.Width,
                            DockPanel.CAPTIONHEIGHT));
                        if (panel.floatForm != null)
                            panel.floatForm.Text = value;
                    }
                }
            }
        }
        #endregion

        /// <summary>
        /// The DockControlCollection class holds the collection of
        /// DockControls that are children of a DockPanel.
        /// </summary>
        public class DockControlCollection : System.Collections.CollectionBase
        {
            public void Add(DockControl control)
            {
                List.Add(control);
            }

            public void Remove(DockControl control)
            {
                List.Remove(control);
            }

            public bool Contains(DockControl control)
            {
                return (List.Contains(control));
            }

            public DockControl Find(Guid guid)
            {
                foreach (DockControl d in this)
                    if (d.guid == guid)
                        return d;
                return null;
            }

            public DockControl this[int index]
            {
                get
                {
                    return (DockControl)List[index];
                }
            }
        }       

        /// <summary>
        /// Paints the background of the particular docked control so that
        /// we can see it in the Visual Studio IDE designer.
        /// </summary>
        /// <param name="e">Paint event arguments.</param>
        protected override void OnPaint(PaintEventArgs e)
        {
            if (DesignMode)
            {
                Pen p = new Pen(SystemColors.ControlDark, 1);
                p.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash;
                Rectangle rc = ClientRectangle;
                --rc.Width;
                --rc.Height;
                e.Graphics.DrawRectangle(p, rc);
                p.Dispose();
            }
        }

        #region Public Methods

        /// <summary>
        /// Ensures that this docked control is visible and selected in its parent DockHost.
        /// </summary>
        /// <param name="host">The host from which to launch this control if it's not
        /// already visible.</param>
        public void EnsureVisible(DockHost host)
        {
            DockPanel panel = null;
            if (host == null)
                throw new ArgumentNullException("You must specify a DockHost for this control");
            
            if (Parent == null)
            {
                panel = new DockPanel();
                panel.Controls.Add(this);
            }
            else
                panel = (DockPanel)Parent;

            // if we're floating, show
            if (Parent is DockPanel)
            {
                if (panel.Parent is FloatForm)
                {
                    if (Parent.Parent.Visible)
                    {
                        panel.SelectedTab = this;
                        return;
                    }
                }
                else if (panel.Parent is DockHost)
                {
                    panel.SelectedTab = this;
                    if (panel.AutoHide)
                    {
                        ((DockHost)panel.Parent).VisiblePanel = panel;
                        panel.Focus();
                    }                    
                    return;
                }
            }
            
            // if we're undocked, show us but not tell us to go active
            if (panel.floatForm != null)
            {
                panel.floatForm.Show();
                panel.SelectedTab = this;
                return;
            }            

            if (panel.LastHost != null)
                host = panel.LastHost;

            host.SuspendLayout();
            host.PrepareForPanel(panel);
            host.Controls.Add(panel);
            host.Controls.SetChildIndex(panel, panel.LastOffset);
            host.ResumeLayout();
            panel.SelectedTab = this;
        }

        /// <summary>
        /// Remove this dock control from the host and make it top-level.
        /// </summary>
        /// <returns>The dock panel.</returns>
        public DockPanel Pop()
        {
            return Pop(Point.Empty);
        }

        /// <summary>
        /// Remove this dock control from the host and make it top-level.
        /// </summary>
        /// <param name="mouseOffset">The mouse offset.</param>
        /// <returns>The dock panel.</returns>
        public DockPanel Pop(Point mouseOffset)
        {
            DockLayoutInfo layout = null;
            if (Parent == null)
                return null;
            DockPanel panel = (DockPanel)Parent;
            if (panel.floatForm != null && panel.floatForm.Controls.Count == 1)
                throw new InvalidOperationException("Cannot pop a tab off an undocked window when that tab is the only one.");

            if (Parent.Controls.Count == 1)
            {
                panel.Pop();
                return panel;
            }

            layout = ((DockHost)panel.Parent).LayoutInfo;

            Control ctrl = panel.TopLevelControl;
            Font font = panel.Font;
            panel.Parent.Focus();

            panel.Controls.Remove(this);

            DockPanel newPanel = new DockPanel();
            newPanel.FloatingWidth = panel.FloatingWidth;
            newPanel.FloatingHeight = panel.FloatingHeight;            
            newPanel.Controls.Add(this);
            newPanel.layoutInfo = layout;
            layout.FloatingPanels.Add(newPanel);

            newPanel.floatForm = DockPanel.CreateFloatingForm(ctrl as Form, layout, newPanel, font,
                newPanel.FloatingWidth, newPanel.FloatingHeight);
            return newPanel;
        }

        #endregion

    }
}
