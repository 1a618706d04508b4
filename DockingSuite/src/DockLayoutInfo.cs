using System;
using System.Drawing;
using System.Text;
using System.Collections;
using System.Windows.Forms;

namespace DockingSuite
{
    /// <summary>
    /// The layout shared by all the DockHosts of one form: its DockControls, its floating panels,
    /// its colours and the hosts on each side of the form.
    /// </summary>
    public class DockLayoutInfo
    {
        private DockControl.DockControlCollection controls = new DockControl.DockControlCollection();
        private DockPanel.DockPanelCollection floatingPanels = new DockPanel.DockPanelCollection();
        private UIColours colors = new UIColours();
        private double inactiveOpacity = 1.0;

        private Form ownerForm = null;
        private DockHost leftDock = null;
        private DockHost rightDock = null;
        private DockHost topDock = null;
        private DockHost bottomDock = null;

        /// <summary>
        /// Every DockControl in the layout.
        /// </summary>
        public DockControl.DockControlCollection Controls
        {
            get { return controls; }
        }

        /// <summary>
        /// The panels that float in their own forms.
        /// </summary>
        public DockPanel.DockPanelCollection FloatingPanels
        {
            get { return floatingPanels; }
        }

        /// <summary>
        /// The colours used to draw captions and tabs.
        /// </summary>
        public UIColours Colors
        {
            get { return colors; }
        }

        /// <summary>
        /// The opacity of a floating form while it is not the active window.
        /// </summary>
        public double InactiveOpacity
        {
            get { return inactiveOpacity; }
            set
            {
                if (value < 0 || value > 1)
                    throw new ArgumentException("Opacity must be between 0 and 1.");
                inactiveOpacity = value;
                foreach (DockPanel panel in floatingPanels)
                    if (panel.floatForm != null && Form.ActiveForm != panel.floatForm)
                        panel.floatForm.Opacity = value;
            }
        }

        /// <summary>
        /// The form that holds the hosts and owns the floating forms.
        /// </summary>
        public Form OwnerForm
        {
            get { return ownerForm; }
            set { ownerForm = value; }
        }

        public DockHost LeftDock
        {
            get { return leftDock; }
            set { leftDock = value; }
        }

        public DockHost RightDock
        {
            get { return rightDock; }
            set { rightDock = value; }
        }

        public DockHost TopDock
        {
            get { return topDock; }
            set { topDock = value; }
        }

        public DockHost BottomDock
        {
            get { return bottomDock; }
            set { bottomDock = value; }
        }

        // The hosts in the order GetLayout writes them.
        private DockHost[] Hosts
        {
            get { return new DockHost[] { leftDock, rightDock, topDock, bottomDock }; }
        }

        /// <summary>
        /// Describes the whole layout as a string: every host's size, its panels in order with
        /// their docked sizes, auto-hide state and tabs, and the floating panels with their bounds.
        /// Tabs are named by their DockControl's Guid.
        /// </summary>
        /// <returns>The layout, for SetLayout.</returns>
        public string GetLayout()
        {
            StringBuilder layout = new StringBuilder();
            foreach (DockHost host in Hosts)
            {
                if (host == null)
                    continue;
                bool vertical = (host.Dock == DockStyle.Left || host.Dock == DockStyle.Right);
                int size = host.collapsed ? host.lastSize : (vertical ? host.Width : host.Height);
                layout.AppendFormat("Host {0} {1}\n", host.Dock, size);
                foreach (DockPanel panel in host.Controls)
                    layout.AppendFormat("Panel {0} {1} {2} {3}\n", panel.DockedWidth, panel.DockedHeight,
                        panel.AutoHide, DescribeTabs(panel));
            }
            foreach (DockPanel panel in floatingPanels)
            {
                if (panel.floatForm == null || !panel.floatForm.Visible)
                    continue;
                Rectangle bounds = panel.floatForm.Bounds;
                layout.AppendFormat("Float {0} {1} {2} {3} {4}\n", bounds.X, bounds.Y, bounds.Width, bounds.Height,
                    DescribeTabs(panel));
            }
            return layout.ToString();
        }

        // The index of the selected tab, then the Guids of the tabs in order.
        private static string DescribeTabs(DockPanel panel)
        {
            string[] guids = new string[panel.Controls.Count];
            for (int i = 0; i < guids.Length; i++)
                guids[i] = ((DockControl)panel.Controls[i]).Guid.ToString();
            return panel.Controls.IndexOf(panel.SelectedTab) + " " + String.Join(",", guids);
        }

        /// <summary>
        /// Puts every DockControl of the layout back where a string from GetLayout says: panels
        /// that were floated, torn off, moved or closed come back to their host, in their order and
        /// sizes, with their tabs, selected tab and auto-hide state. Floating forms that the string
        /// does not hold are hidden.
        /// </summary>
        /// <param name="layout">A string from GetLayout.</param>
        public void SetLayout(string layout)
        {
            if (layout == null)
                throw new ArgumentNullException("layout");
            string[] lines = layout.Split(new char[] { '\n' }, StringSplitOptions.RemoveEmptyEntries);

            // Every panel in use now: docked, floating, or closed but still holding tabs.
            ArrayList panels = new ArrayList();
            foreach (DockHost host in Hosts)
                if (host != null)
                    foreach (DockPanel panel in host.Controls)
                        panels.Add(panel);
            foreach (DockPanel panel in floatingPanels)
                if (!panels.Contains(panel))
                    panels.Add(panel);
            foreach (DockControl control in controls)
                if (control.Parent is DockPanel && !panels.Contains(control.Parent))
                    panels.Add(control.Parent);

            // Each panel of the string takes back the panel that holds its first tab now.
            DockPanel[] targets = new DockPanel[lines.Length];
            for (int i = 0; i < lines.Length; i++)
            {
                string[] fields = lines[i].Split(' ');
                if (fields[0] == "Host")
                    continue;
                DockControl first = controls.Find(new Guid(fields[fields.Length - 1].Split(',')[0]));
                DockPanel owner = first != null ? first.Parent as DockPanel : null;
                if (owner != null && Array.IndexOf(targets, owner) == -1)
                    targets[i] = owner;
            }

            foreach (DockPanel panel in panels)
            {
                if (panel.floatForm != null)
                {
                    FloatForm form = panel.floatForm;
                    form.Controls.Remove(panel);
                    panel.floatForm = null;
                    panel.Dock = DockStyle.None;
                    form.Close();
                }
                else if (panel.Parent is DockHost)
                {
                    DockHost host = (DockHost)panel.Parent;
                    if (host.VisiblePanel == panel)
                        host.VisiblePanel = null;
                    host.Controls.Remove(panel);
                }
                if (((IList)floatingPanels).Contains(panel))
                    floatingPanels.Remove(panel);
                panel.AutoHide = false;
            }
            foreach (DockControl control in controls)
                if (control.Parent != null)
                    control.Parent.Controls.Remove(control);

            DockHost current = null;
            ArrayList autoHidden = new ArrayList();
            for (int i = 0; i < lines.Length; i++)
            {
                string[] fields = lines[i].Split(' ');
                if (fields[0] == "Host")
                {
                    FinishHost(current, autoHidden);
                    current = FindHost((DockStyle)Enum.Parse(typeof(DockStyle), fields[1]));
                    current.SuspendLayout();
                    current.collapsed = false;
                    current.lastSize = -1;
                    if (current.Dock == DockStyle.Left || current.Dock == DockStyle.Right)
                        current.Width = Int32.Parse(fields[2]);
                    else
                        current.Height = Int32.Parse(fields[2]);
                    continue;
                }

                DockPanel panel = targets[i] != null ? targets[i] : new DockPanel();
                if (!FillPanel(panel, fields[fields.Length - 2], fields[fields.Length - 1]))
                    continue;
                panel.SetLayoutInfo(this);
                if (fields[0] == "Panel")
                {
                    panel.SetDockedWidth(Int32.Parse(fields[1]));
                    panel.SetDockedHeight(Int32.Parse(fields[2]));
                    current.Controls.Add(panel);
                    if (Boolean.Parse(fields[3]))
                        autoHidden.Add(panel);
                }
                else
                {
                    Rectangle bounds = new Rectangle(Int32.Parse(fields[1]), Int32.Parse(fields[2]),
                        Int32.Parse(fields[3]), Int32.Parse(fields[4]));
                    floatingPanels.Add(panel);
                    panel.floatForm = DockPanel.CreateFloatingForm(ownerForm, this, panel, panel.Font,
                        bounds.Width, bounds.Height);
                    panel.floatForm.Bounds = bounds;
                }
            }
            FinishHost(current, autoHidden);
        }

        // Puts the tabs named by their Guids into the panel and selects one; false when none of
        // them is in the layout.
        private bool FillPanel(DockPanel panel, string selected, string guids)
        {
            DockControl selectedTab = null;
            string[] names = guids.Split(',');
            for (int i = 0; i < names.Length; i++)
            {
                DockControl control = controls.Find(new Guid(names[i]));
                if (control == null)
                    continue;
                panel.Controls.Add(control);
                if (i == Int32.Parse(selected))
                    selectedTab = control;
            }
            if (panel.Controls.Count == 0)
                return false;
            if (selectedTab != null)
                panel.SelectedTab = selectedTab;
            return true;
        }

        private void FinishHost(DockHost host, ArrayList autoHidden)
        {
            if (host == null)
                return;
            foreach (DockPanel panel in autoHidden)
                panel.AutoHide = true;
            autoHidden.Clear();
            host.ResumeLayout();
            host.SpreadLayout();
        }

        private DockHost FindHost(DockStyle dock)
        {
            foreach (DockHost host in Hosts)
                if (host != null && host.Dock == dock)
                    return host;
            throw new ArgumentException("The layout names a " + dock + " host that this form lacks.");
        }
    }
}
