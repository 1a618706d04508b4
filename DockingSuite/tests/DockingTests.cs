/*
 * Runs xUnit tests against DockingSuite on a real, shown Form built by TestForm, which each test
 * disposes at its end. Mouse input goes in by calling the controls' non-public OnMouseDown and
 * OnMouseUp handlers through reflection, together with their public DoMouseMove. Cursor.Position
 * is set where code reads the real pointer, as in the auto-hide timer. The tests check docking and
 * tab selection, closing, auto-hide, split and edge resizing, floating and docking back, drop
 * targets, EnsureVisible, saving and restoring a layout, colours and opacity, and designer
 * attributes.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using DockingSuite;
using Xunit;

namespace DockingSuite.Tests
{
    /// <summary>
    /// A form laid out the way a designer lays one out: a left host with two panels (the first
    /// with two tabs), a right host with one panel, and empty top and bottom hosts.
    /// </summary>
    class TestForm : IDisposable
    {
        /// <summary>
        /// One form holds four hosts, three panels and four tabbed controls; each test gets a fresh
        /// set.
        /// </summary>
        public Form Form = new Form();
        public DockHost Left = new DockHost(), Right = new DockHost(), Top = new DockHost(), Bottom = new DockHost();
        public DockPanel P1 = new DockPanel(), P2 = new DockPanel(), P3 = new DockPanel();
        public DockControl A = new DockControl(), B = new DockControl(), C = new DockControl(), D = new DockControl();

        public TestForm()
        {
            A.Text = "Alpha"; B.Text = "Beta"; C.Text = "Gamma"; D.Text = "Delta";
            Left.Controls.AddRange(new Control[] { P1, P2 });
            Left.Dock = DockStyle.Left;
            Left.Size = new Size(200, 500);
            P1.Controls.AddRange(new Control[] { A, B });
            // 200 + 300 fills the 500-pixel height of the left host, and P3's 500 fills the right
            // host.
            P1.DockedHeight = 200;
            P1.SelectedTab = A;
            P2.Controls.AddRange(new Control[] { C });
            P2.DockedHeight = 300;
            Right.Controls.AddRange(new Control[] { P3 });
            Right.Dock = DockStyle.Right;
            Right.Size = new Size(180, 500);
            P3.Controls.AddRange(new Control[] { D });
            P3.DockedHeight = 500;
            Top.Dock = DockStyle.Top;
            Bottom.Dock = DockStyle.Bottom;
            Form.ClientSize = new Size(800, 500);
            Form.Controls.AddRange(new Control[] { Top, Bottom, Left, Right });
            Form.StartPosition = FormStartPosition.Manual;
            Form.Location = new Point(0, 0);
            // Showing the form and pumping messages gives the controls handles and a first layout
            // before any test reads positions or sizes.
            Form.Show();
            Application.DoEvents();
        }

        /// <summary>
        /// Read from the left host; the first test checks that the right host shares the same
        /// layout.
        /// </summary>
        public DockLayoutInfo Layout
        {
            get { return Left.LayoutInfo; }
        }

        public void Dispose()
        {
            Form.Close();
            Form.Dispose();
        }
    }

    public class DockingTests
    {
        /// <summary>
        /// The name must match exactly one non-public instance method, or GetMethod throws or
        /// returns null and the call fails; exceptions thrown inside arrive wrapped in
        /// TargetInvocationException.
        /// </summary>
        static void Call(Control control, string method, params object[] args)
        {
            control.GetType().GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(control, args);
        }

        /// <summary>
        /// A single click with no wheel movement.
        /// </summary>
        static MouseEventArgs Mouse(MouseButtons button, Point p)
        {
            return new MouseEventArgs(button, 1, p.X, p.Y, 0);
        }

        /// <summary>
        /// Uses integer division, so (10, 20, 15, 7) gives (17, 23).
        /// </summary>
        static Point Centre(Rectangle r)
        {
            return new Point(r.X + r.Width / 2, r.Y + r.Height / 2);
        }

        // Moves the mouse over a caption button and clicks it, as DockPanel sees it.
        static void ClickCaptionButton(DockPanel panel, Rectangle button)
        {
            // The move comes before the press and release, in the order a real mouse would give
            // them.
            Point p = Centre(button);
            panel.DoMouseMove(Mouse(MouseButtons.None, p));
            Call(panel, "OnMouseDown", Mouse(MouseButtons.Left, p));
            Call(panel, "OnMouseUp", Mouse(MouseButtons.Left, p));
            Application.DoEvents();
        }

        [Fact]
        public void DockedPanelsShareTheHostAndShowTheClickedTab()
        {
            using (TestForm f = new TestForm())
            {
                Assert.Same(f.Layout, f.Right.LayoutInfo);
                // The four tabbed controls A, B, C and D all count as members of the one layout.
                Assert.Equal(4, f.Layout.Controls.Count);
                Assert.True(f.Left.Visible);
                // The top host holds no panels, so it stays hidden.
                Assert.False(f.Top.Visible);
                Assert.Equal(0, f.P1.Top);
                Assert.Equal(f.Left.ClientSize.Height, f.P2.Bottom);
                // The first panel starts at the top, the second ends at the bottom, and a gap is
                // left between them.
                Assert.True(f.P2.Top > f.P1.Bottom);

                // A press and release on the centre of B's tab make B the selected tab, showing it
                // and hiding A while B stays in P1.
                Call(f.P1, "OnMouseDown", Mouse(MouseButtons.Left, Centre(f.B.TabBounds)));
                Call(f.P1, "OnMouseUp", Mouse(MouseButtons.Left, Centre(f.B.TabBounds)));
                Assert.Same(f.B, f.P1.SelectedTab);
                Assert.True(f.B.Visible);
                Assert.False(f.A.Visible);
                Assert.Same(f.P1, f.B.Parent);
            }
        }

        [Fact]
        public void CloseButtonRemovesDockedPanelAndHidesFloatingForm()
        {
            using (TestForm f = new TestForm())
            {
                CloseAction? closed = null;
                // Records the CloseAction that each close reports, so a docked close can be told
                // apart from a floating one.
                DockControl.ControlClosedEventHandler handler = delegate(object sender, ControlClosedEventArgs e) { closed = e.CloseAction; };
                f.C.Closed += handler;
                f.D.Closed += handler;
                ClickCaptionButton(f.P2, f.P2.CloseBounds);
                Assert.Null(f.P2.Parent);
                Assert.Equal(CloseAction.RemovedFromHost, closed);
                // After P2 is removed, P1 takes the whole height of the left host.
                Assert.Equal(f.Left.ClientSize.Height, f.P1.Bottom);

                closed = null;
                // Floated first, so the close button now acts on a floating form instead of a
                // host.
                f.P3.Pop();
                ClickCaptionButton(f.P3, f.P3.CloseBounds);
                Assert.False(f.P3.floatForm.Visible);
                Assert.Equal(CloseAction.FloatingFormClosed, closed);
                // The right host is empty now and hides.
                Assert.False(f.Right.Visible);
            }
        }

        [Fact]
        public void PinCollapsesPanelToTabAndDocksItBack()
        {
            using (TestForm f = new TestForm())
            {
                // Pressing the pin makes P3 auto hide while it stays the host's showing panel.
                ClickCaptionButton(f.P3, f.P3.AutoHideBounds);
                Assert.True(f.P3.AutoHide);
                Assert.Same(f.P3, f.Right.VisiblePanel);

                // Leaving the host, with the focus elsewhere, hides the panel.
                f.P1.Focus();
                Cursor.Position = f.Form.PointToScreen(new Point(400, 300));
                // Calls the timer handler directly with null sender and arguments; it reads the
                // cursor, set just above to a point outside the host.
                Call(f.Right, "OnAutoHideTick", null, null);
                Application.DoEvents();
                Assert.Null(f.Right.VisiblePanel);
                // The host holds only an auto-hidden panel: it shrinks to its tab strip.
                Assert.True(f.Right.Collapsed);
                // Collapsed, the host is exactly the width of the auto-hide tab strip.
                Assert.Equal(DockPanel.AUTOHIDETABSIZE, f.Right.Width);
                Assert.False(f.P3.Visible);

                // Pointing at the tab slides the panel out.
                Cursor.Position = f.Right.PointToScreen(Centre(f.D.TabBounds));
                Call(f.Right, "OnAutoHideTick", null, null);
                Assert.Same(f.P3, f.Right.VisiblePanel);
                Assert.True(f.P3.Visible);
                // Slid out, the host is back at its 180-pixel width.
                Assert.Equal(180, f.Right.Width);

                ClickCaptionButton(f.P3, f.P3.AutoHideBounds);
                Assert.False(f.P3.AutoHide);
                // Once P3 is docked again, no panel counts as the auto-hidden one on show and the
                // host keeps its full width.
                Assert.Null(f.Right.VisiblePanel);
                Assert.False(f.Right.Collapsed);
                Assert.Equal(180, f.Right.Width);
                Assert.True(f.P3.Visible);

                // A panel added to a host that holds only an auto-hidden panel.
                ClickCaptionButton(f.P3, f.P3.AutoHideBounds);
                DockPanel added = new DockPanel();
                f.Right.Controls.AddRange(new Control[] { added });
                Assert.Same(f.Right, added.Parent);

                // VisiblePanel only takes a panel that auto hides; P1 is docked, so setting it
                // throws.
                Assert.Throws<InvalidOperationException>(() => f.Left.VisiblePanel = f.P1);
            }
        }

        [Fact]
        public void DraggingTheGapAndTheInnerEdgeResizes()
        {
            using (TestForm f = new TestForm())
            {
                int height = f.P1.Height;
                // Drags from the centre of the gap between P1 and P2 to 50 pixels further down.
                Point gap = Centre(f.P1.ResizeBounds);
                Call(f.Left, "OnMouseDown", Mouse(MouseButtons.Left, gap));
                f.Left.DoMouseMove(Mouse(MouseButtons.Left, new Point(gap.X, gap.Y + 50)));
                Call(f.Left, "OnMouseUp", Mouse(MouseButtons.Left, new Point(gap.X, gap.Y + 50)));
                // The check takes a height between 30 and 55 pixels larger rather than exactly 50.
                Assert.InRange(f.P1.Height, height + 30, height + 55);
                // The panels stay 3 pixels apart and P2 still reaches the bottom of the host.
                Assert.Equal(f.P2.Top, f.P1.Bottom + 3);
                Assert.Equal(f.Left.ClientSize.Height, f.P2.Bottom);

                // The inner edge of a left host is its right side; it grows up to MaximumSize.
                Point edge = new Point(f.Left.Width - 2, 100);
                Call(f.Left, "OnMouseDown", Mouse(MouseButtons.Left, edge));
                f.Left.DoMouseMove(Mouse(MouseButtons.Left, new Point(edge.X + 50, 100)));
                Call(f.Left, "OnMouseUp", Mouse(MouseButtons.Left, new Point(edge.X + 50, 100)));
                // 200 + 50 gives 250.
                Assert.Equal(250, f.Left.Width);

                Call(f.Left, "OnMouseDown", Mouse(MouseButtons.Left, new Point(f.Left.Width - 2, 100)));
                // Asks for 200 pixels more than the current width; the width stops at MaximumSize.
                f.Left.DoMouseMove(Mouse(MouseButtons.Left, new Point(f.Left.Width + 200, 100)));
                Call(f.Left, "OnMouseUp", Mouse(MouseButtons.Left, new Point(f.Left.Width + 200, 100)));
                Assert.Equal(f.Left.MaximumSize, f.Left.Width);
            }
        }

        [Fact]
        public void PopPushAndTearOffFloatAndDockBack()
        {
            using (TestForm f = new TestForm())
            {
                // Pop moves P2 to a floating form owned by the main form and lists it among the
                // layout's floating panels.
                f.P2.Pop();
                Assert.IsType<FloatForm>(f.P2.Parent);
                Assert.True(f.P2.floatForm.Visible);
                Assert.Contains(f.P2, f.Layout.FloatingPanels.Cast<DockPanel>());
                Assert.Same(f.Form, f.P2.floatForm.Owner);
                // A panel that already floats cannot be popped again.
                Assert.Throws<InvalidOperationException>(() => f.P2.Pop());
                f.P2.DockedHeight = 250;

                // Push docks P2 at index 0 of the left host and drops its floating form.
                f.P2.Push(f.Left, 0);
                Assert.Same(f.Left, f.P2.Parent);
                Assert.Equal(0, f.Left.Controls.IndexOf(f.P2));
                Assert.Null(f.P2.floatForm);
                // A panel that is already docked cannot be pushed again.
                Assert.Throws<InvalidOperationException>(() => f.P2.Push(f.Left, 0));

                // Popping a tab moves B into a new floating panel and leaves P1 with only A.
                DockPanel torn = f.B.Pop();
                Assert.Same(torn, f.B.Parent);
                Assert.NotSame(f.P1, torn);
                Assert.True(torn.floatForm.Visible);
                Assert.Single(f.P1.Controls);
                // The only tab of a floating panel can't be torn off.
                Assert.Throws<InvalidOperationException>(() => f.B.Pop());
            }
        }

        [Fact]
        public void DockingManagerTargetsHostsPanelsAndFloatingBounds()
        {
            using (TestForm f = new TestForm())
            {
                Point start = f.P3.PointToScreen(new Point(20, 5));
                // The source host and panel come first; 200 by 300 is the size the test expects
                // for a floating target.
                DockingManager manager = new DockingManager(f.Right, f.P3, f.Layout, 200, 300);
                // A one-pixel move gives no target yet.
                manager.MouseMove(new Point(start.X + 1, start.Y));
                Assert.Null(manager.Target);

                // Over the empty, hidden top host.
                manager.MouseMove(f.Form.PointToScreen(new Point(400, 5)));
                // The top host is empty and hidden, yet it is still chosen as a target.
                Assert.Same(f.Top, manager.Target.Host);

                // Over another panel's tab strip.
                manager.MouseMove(f.P1.PointToScreen(Centre(f.B.TabBounds)));
                Assert.Same(f.P1, manager.Target.Panel);

                // Anywhere else it floats.
                Point away = f.Form.PointToScreen(new Point(400, 300));
                // Away from hosts and tab strips, the target has no host and no panel, only 200 by
                // 300 bounds around the point.
                manager.MouseMove(away);
                manager.Commit();
                Assert.Null(manager.Target.Host);
                Assert.Null(manager.Target.Panel);
                Assert.Equal(new Size(200, 300), manager.Target.Bounds.Size);
                Assert.True(manager.Target.Bounds.Contains(away));
            }
        }

        [Fact]
        public void EnsureVisibleBringsBackClosedFloatingAndHiddenControls()
        {
            using (TestForm f = new TestForm())
            {
                int shown = 0;
                // Counts how often BeforeFirstShown fires; two calls to EnsureVisible raise it
                // only once.
                f.B.BeforeFirstShown += delegate { shown++; };
                f.B.EnsureVisible(f.Left);
                f.B.EnsureVisible(f.Left);
                Assert.Same(f.B, f.P1.SelectedTab);
                Assert.Equal(1, shown);

                ClickCaptionButton(f.P2, f.P2.CloseBounds);
                // The host passed is Right, yet the closed P2 comes back to Left at its old index
                // 1.
                f.C.EnsureVisible(f.Right);
                Assert.Same(f.Left, f.P2.Parent);
                Assert.Equal(1, f.Left.Controls.IndexOf(f.P2));

                f.P3.Pop();
                // A hidden floating form is shown again.
                f.P3.floatForm.Hide();
                f.D.EnsureVisible(f.Right);
                Assert.True(f.P3.floatForm.Visible);

                f.P2.AutoHide = true;
                // An auto-hidden panel is brought out as the showing panel of its host.
                f.C.EnsureVisible(f.Left);
                Assert.Same(f.P2, f.Left.VisiblePanel);

                // A null host throws ArgumentNullException.
                Assert.Throws<ArgumentNullException>(() => f.A.EnsureVisible(null));
            }
        }

        [Fact]
        public void SetLayoutRestoresWhatGetLayoutDescribed()
        {
            using (TestForm f = new TestForm())
            {
                f.Left.Width = 150;
                // The saved layout text names each control by its Guid.
                string start = f.Layout.GetLayout();
                Assert.Contains(f.A.Guid.ToString(), start);

                // Tears off a tab, floats a panel, closes a panel and auto hides one, so the
                // layout text differs.
                f.B.Pop();
                f.P2.Pop();
                ClickCaptionButton(f.P3, f.P3.CloseBounds);
                f.P1.AutoHide = true;
                Assert.NotEqual(start, f.Layout.GetLayout());

                // Restoring gives back text equal to what was saved, with the controls, hosts,
                // width and floating state as they were.
                f.Layout.SetLayout(start);
                Application.DoEvents();
                Assert.Equal(start, f.Layout.GetLayout());
                Assert.Same(f.P1, f.A.Parent);
                Assert.Same(f.P1, f.B.Parent);
                Assert.Same(f.Left, f.P1.Parent);
                Assert.False(f.P1.AutoHide);
                // D's panel sits in the right host again.
                Assert.Same(f.Right, f.D.Parent.Parent);
                Assert.Equal(150, f.Left.Width);
                Assert.Empty(f.Layout.FloatingPanels);
            }
        }

        [Fact]
        public void ColoursAndInactiveOpacityTakeEffect()
        {
            using (TestForm f = new TestForm())
            {
                // Setting the colour through one host is seen by the other, because both read the
                // same layout's colours.
                f.Left.Colors.InactiveCaption = Color.FromArgb(255, 10, 200, 30);
                Assert.Same(f.Left.Colors, f.Right.Colors);
                Bitmap bitmap = new Bitmap(f.P2.Width, f.P2.Height);
                f.P2.DrawToBitmap(bitmap, new Rectangle(0, 0, bitmap.Width, bitmap.Height));
                // Pixel (2, 2) lies in the caption and left of where the caption text starts at x
                // = 3, so it shows the inactive caption fill of the unfocused P2.
                Assert.Equal(Color.FromArgb(255, 10, 200, 30).ToArgb(), bitmap.GetPixel(2, 2).ToArgb());

                // With the main form active after the pop, P2's floating form is inactive and
                // takes half opacity, checked to two decimals.
                f.Layout.InactiveOpacity = 0.5;
                f.P2.Pop();
                f.Form.Activate();
                Application.DoEvents();
                Assert.Equal(0.5, f.P2.floatForm.Opacity, 2);
                // A value of 2 is rejected with ArgumentException.
                Assert.Throws<ArgumentException>(() => f.Layout.InactiveOpacity = 2);
            }
        }

        [Fact]
        public void DesignersAreJoinedToTheirControls()
        {
            foreach (Type type in new Type[] { typeof(DockHost), typeof(DockPanel), typeof(DockControl) })
            {
                // The designer type name is split at its first comma to keep the type part and
                // drop the assembly part; the type is then looked up in the control's own
                // assembly.
                DesignerAttribute designer = (DesignerAttribute)TypeDescriptor.GetAttributes(type)[typeof(DesignerAttribute)];
                Type designerType = type.Assembly.GetType(designer.DesignerTypeName.Split(',')[0]);
                // Each designer must derive from ParentControlDesigner.
                Assert.True(typeof(ParentControlDesigner).IsAssignableFrom(designerType));
            }
        }
    }
}
