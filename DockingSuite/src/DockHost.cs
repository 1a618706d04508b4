/*
 * Hosts dockable panels along one edge of a parent form. It stacks them along the host's long
 * axis, lets the user drag the host's inner edge or the gaps between panels to resize, and shows
 * tab buttons for auto-hidden panels that open on hover. Mouse down picks a resize type and starts
 * a PanelResizing or HostResizing helper, mouse move feeds it points, and mouse up commits it.
 * Sibling hosts on the same parent end up sharing one DockLayoutInfo, which records every docked
 * control and which host sits on which side. A 500 ms timer closes an open auto-hide panel once
 * the cursor has moved well away and the panel holds no focus.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms.Design;

namespace DockingSuite
{
	/// <summary>
	/// A control host for docking windows.
	/// </summary>
	[Designer(typeof(DockHostDesigner))]
	public partial class DockHost : Control
	{
		/// <summary>
		/// Thickness in pixels of the grab strip that LayoutPanel places just after each panel,
		/// except the last panel and the visible auto-hide panel.
		/// </summary>
		private const int INNERRESIZEPADDING = 3;
		/// <summary>
		/// Margin in pixels used in two places: the smallest allowed MaximumSize, and how far the
		/// client area is grown on every side before the cursor counts as having left the host.
		/// </summary>
		internal const int DOCKTOLERANCE = 20;

		/// <summary>
		/// A list of resizing types.
		/// </summary>
		public enum ResizeType
		{
			None,
			Top,
			Left,
			Bottom,
			Right,
			UpDown,
			LeftRight
		}

		/// <summary>
		/// Replaced by a sibling host's instance in DiscoverHost, so hosts on one parent share the
		/// same object.
		/// </summary>
		private DockLayoutInfo layoutInfo;

		/// <summary>
		/// Set by FindResizeType and read by the mouse handlers. It stays set after mouse up, so
		/// the next mouse down recomputes it.
		/// </summary>
		internal ResizeType resizeType = ResizeType.None;
		/// <summary>
		/// The panel whose ResizeBounds strip was hit. Only set for UpDown and LeftRight, and
		/// cleared on mouse up.
		/// </summary>
		internal DockPanel resizingPanel = null;

		/// <summary>
		/// At most one of these is non-null during a drag. Each is created on mouse down and
		/// committed and dropped on mouse up.
		/// </summary>
		private PanelResizing panelResizing = null;
		private HostResizing hostResizing = null;

		private int maximumSize = 300;
		/// <summary>
		/// While true, OnLayout skips SpreadLayout, so layout passes raised midway through a size
		/// redistribution don't rescale half-updated sizes.
		/// </summary>
		internal bool ignoreLayoutChanges = false;

		internal Point dragStart = Point.Empty;

		private bool showAutoHideBar = false;
		private Rectangle autoHideBounds = Rectangle.Empty;

		/// <summary>
		/// Runs while an auto-hide panel may be open. OnAutoHideTick stops it once the cursor is
		/// outside the host and tolerance margin.
		/// </summary>
		private Timer autoHideTimer = null;
		private DockPanel autoHideShowing = null;

		internal int lastSize = -1;
		internal bool collapsed = false;

		/// <summary>
		/// Create a new DockHost.
		/// </summary>
		public DockHost()
		{
			// Double buffering plus redraw on resize keeps the painted auto-hide bar from
			// flickering during drags.
			SetStyle(ControlStyles.ResizeRedraw, true);
			SetStyle(ControlStyles.DoubleBuffer, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);

			Dock = DockStyle.Right;

			autoHideTimer = new Timer();
			autoHideTimer.Interval = 500;
			autoHideTimer.Tick += new EventHandler(OnAutoHideTick);

			layoutInfo = new DockLayoutInfo();
		}

		/// <summary>
		/// Gets the layout information for this host.
		/// </summary>
		[Browsable(false)]
		public DockLayoutInfo LayoutInfo
		{
			get { return layoutInfo; }
		}

		/// <summary>
		/// Gets a value for the width around the outer edge of a docked control that can be resizes the host.
		/// </summary>
		private int RESIZEPADDING
		{
			// The grab band is wider in the designer (10 px) than at runtime (4 px). LayoutPanel
			// also uses this value to inset panels from the resizable edge.
			get
			{
				if(DesignMode)
					return 10;
				else
					return 4;
			}
		}
		#region Overrides

		/// <summary>
		/// Override the control collection to accommodate for only dockable controls.
		/// </summary>
		/// <returns></returns>
		protected override ControlCollection CreateControlsInstance()
		{
			return new DockHostControlCollection(this);
		}

		/// <summary>
		/// Handle the mouse move logic.
		/// </summary>
		/// <param name="e">A MouseEventArgs instance.</param>
		internal void DoMouseMove(MouseEventArgs e)
		{
			// With the left button held, moves go to whichever drag helper mouse down created.
			// Without it, the resize type and cursor are only refreshed as a hover hint.
			if((e.Button & MouseButtons.Left) == MouseButtons.Left)
			{
				switch(resizeType)
				{
					case ResizeType.UpDown:
					case ResizeType.LeftRight:
						if(panelResizing != null)
							panelResizing.MouseMove(new Point(e.X, e.Y));
						break;
					case ResizeType.Top:
					case ResizeType.Left:
					case ResizeType.Bottom:
					case ResizeType.Right:
						if(hostResizing != null)
							hostResizing.MouseMove(new Point(e.X, e.Y));
						break;
				}
			}
			else
			{
				// A collapsed host offers no resize cursor on hover.
				if(!collapsed)
					FindResizeType(e);
			}

			DockPanel outPanel;
			DockControl outControl;

			if(AreWeInAutoHideButton(out outPanel, out outControl))
			{
				// Disabling and re-enabling restarts the timer, so the panel under a hovered tab
				// opens a full interval after the mouse last moved over it.
				autoHideTimer.Enabled = false;
				autoHideTimer.Enabled = true;
			}
		}

		/// <summary>
		/// See DoMouseMove.
		/// </summary>
		/// <param name="e">The MouseEventArgs instance.</param>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove (e);
			DoMouseMove(e);
		}

		/// <summary>
		/// Handles logic to finalise resizing.
		/// </summary>
		/// <param name="e">The MouseEventArgs instance.</param>
		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp (e);
			// Commits the drag started in OnMouseDown. Both helpers are cleared either way, so a
			// later move without a press can't reach a stale helper.
			switch(resizeType)
			{
				case ResizeType.UpDown:
				case ResizeType.LeftRight:
					if(panelResizing != null)
						panelResizing.Commit();
					panelResizing = null;	
					break;
				case ResizeType.Top:
				case ResizeType.Left:
				case ResizeType.Bottom:
				case ResizeType.Right:
					if(hostResizing != null)
						hostResizing.Commit();
					hostResizing = null;
					break;
			}
			// Runs one auto-hide check right away instead of waiting for the next tick, so a
			// release outside the host can close the open panel at once.
			OnAutoHideTick(null, null);
			resizingPanel = null;
		}

		/// <summary>
		/// Restore standard cursor if mouse leaves.
		/// </summary>
		/// <param name="e">An EventArgs instance.</param>
		protected override void OnMouseLeave(EventArgs e)
		{
			base.OnMouseLeave (e);
			Cursor = Cursors.Default;
		}

		/// <summary>
		/// Handles mouse down events and begins resizing operations.
		/// </summary>
		/// <param name="e">The MouseEventArgs instance.</param>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown (e);
			// The resize type is recomputed at press time rather than trusted from hover, because
			// a press can arrive without a prior move.
			if(e.Button == MouseButtons.Left)
			{
				FindResizeType(e);
				switch(resizeType)
				{
					case ResizeType.UpDown:
					case ResizeType.LeftRight:
						panelResizing = new PanelResizing(new Point(e.X, e.Y), this, resizingPanel);
						break;
					case ResizeType.Bottom:
					case ResizeType.Top:
					case ResizeType.Left:
					case ResizeType.Right:
						hostResizing = new HostResizing(new Point(e.X, e.Y), this);
						break;
				}
			}

			// Any click on the host, resizing or not, moves focus to the open auto-hide panel.
			// This also keeps it from closing while it holds focus.
			if(VisiblePanel != null)
				VisiblePanel.Focus();
		}

		/// <summary>
		/// Gets an instnace of UIColours defining how window decorations should be rendered.
		/// </summary>
		[Category("Appearance")]
		[Description("Allows customizing of the colors used to draw titlebars and tabstrips.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		[TypeConverterAttribute(typeof(ExpandableObjectConverter))]
		public UIColours Colors
		{
			get { return layoutInfo.Colors; }
		}

		/// <summary>
		/// Gets or sets the maximum width or height available when placing a docking window here.
		/// </summary>
		[Category("Layout")]
		[DefaultValue(300)]
		public int MaximumSize
		{
			get { return maximumSize; }
			set
			{
				// For example, 15 throws, while 20 is accepted. The current thickness is then
				// clipped along the axis that Dock makes variable.
				if(value < DOCKTOLERANCE)
					throw new ArgumentException("Minimum value for Maximum Size is " + DOCKTOLERANCE.ToString() + ".");
				maximumSize = value;
				// For Top or Bottom the height is the thickness. For Left or Right it is the
				// width.
				if(Dock == DockStyle.Top || Dock == DockStyle.Bottom)
				{
					if(Height > maximumSize)
						Height = maximumSize;
				}
				else if(Width > maximumSize)
					Width = maximumSize;
			}
		}

		/// <summary>
		/// See Control.BackColor.
		/// </summary>
		[Browsable(false)]
		public override Color BackColor
		{
			get
			{
				return base.BackColor;
			}
			set
			{
				base.BackColor = value;
			}
		}

		/// <summary>
		/// See Control.BackgroundImage.
		/// </summary>
		[Browsable(false)]
		public override Image BackgroundImage
		{
			get
			{
				return base.BackgroundImage;
			}
			set
			{
				base.BackgroundImage = value;
			}
		}

		/// <summary>
		/// See Control.ForeColor.
		/// </summary>
		[Browsable(false)]
		public override Color ForeColor
		{
			get
			{
				return base.ForeColor;
			}
			set
			{
				base.ForeColor = value;
			}
		}

		/// <summary>
		/// See Control.Cursor.
		/// </summary>
		[Browsable(false)]
		public override Cursor Cursor
		{
			get
			{
				return base.Cursor;
			}
			set
			{
				base.Cursor = value;
			}
		}

		/// <summary>
		/// See Control.Text.
		/// </summary>
		[Browsable(false)]
		public override string Text
		{
			get
			{
				return base.Text;
			}
			set
			{
				base.Text = value;
			}
		}

		/// <summary>
		/// Gets or sets the position of the hospt, which determines how it is laid out.
		/// </summary>
		[DefaultValue(DockStyle.Right)]
		public override DockStyle Dock
		{
			get
			{
				return base.Dock;
			}
			set
			{
				if(value == DockStyle.Fill || value == DockStyle.None)
					throw new ArgumentException("Must choose Top, Left, Bottom or Right.");

				// When switching between vertical and horizontal edges, the old thickness carries
				// over. For example, a Right host 200 wide becomes a Top host 200 high.
				if((Dock == DockStyle.Left || Dock == DockStyle.Right) && (value == DockStyle.Top || value == DockStyle.Bottom))
					Height = Width;

				if((Dock == DockStyle.Top || Dock == DockStyle.Bottom) && (value == DockStyle.Left || value == DockStyle.Right))
					Width = Height;

				base.Dock = value;
				// Panels are repositioned right away for the new edge.
				CalculateLayout();
			}
		}

		/// <summary>
		/// Handle drawing overrides.
		/// </summary>
		/// <param name="e">A PaintEventArgs Instance.</param>
		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint (e);

			// The bar is painted only when the flag is set. The buttons drawn over it use the same
			// offset walk as AreWeInAutoHideButton, so hit-testing matches the painting.
			if(showAutoHideBar)
			{
				Brush b = new SolidBrush(DockPanel.GetTabColour());
				e.Graphics.FillRectangle(b, autoHideBounds);
				b.Dispose();

				DrawAutoHideButtons(e.Graphics);
			}
		}

		/// <summary>
		/// Gets a collapsed state.
		/// </summary>
		[Browsable(false)]
		public bool Collapsed
		{
			get { return collapsed; }
		}
		#endregion
		#region Auto Hide Code

		private bool ShouldSerializeVisiblePanel()
		{
			return false;
		}


		/// <summary>
		/// Gets or sets the panel (if any) that is currently showing as auto hide.
		/// </summary>
		[Browsable(false)]
		public DockPanel VisiblePanel
		{
			get { return autoHideShowing; }
			set
			{
				// Only an auto-hide panel owned by this host can be shown. Null closes any open
				// one.
				if(value != null)
				{
					if(!Controls.Contains(value))
						throw new InvalidOperationException("Panel must belong to this host.");
					if(!value.AutoHide)
						throw new InvalidOperationException("Panel must be set to auto-hide.");
				}
				autoHideShowing = value;
				CalculateLayout();

				// Starts the timer so the panel closes again once the cursor leaves.
				if(value != null)
					autoHideTimer.Enabled = true;
			}
		}

		private void OnAutoHideTick(object sender, EventArgs e)
		{
			Rectangle cr = ClientRectangle;
			// Growing the area by 20 px on each side lets the cursor stray slightly past the edge
			// without closing the panel.
			cr.Inflate(DOCKTOLERANCE, DOCKTOLERANCE);
			if(!cr.Contains(PointToClient(Cursor.Position)))
			{
				if(VisiblePanel != null)
				{
					// A focused panel stays open even with the cursor far away, and the timer
					// keeps running so it is checked again later.
					if(VisiblePanel.ContainsFocus)
						return;
				}
				autoHideTimer.Enabled = false;
				if(VisiblePanel != null)
					VisiblePanel = null;

				return;
			}

			DockPanel pnl;
			DockControl ctrl;

			// Hovering another tab switches the selected tab and, if needed, which panel is open.
			if(AreWeInAutoHideButton(out pnl, out ctrl))
			{
				pnl.SelectedTab = ctrl;
				if(VisiblePanel != pnl)
					VisiblePanel = pnl;
			}
		}

		private bool AreWeInAutoHideButton(out DockPanel outPanel, out DockControl outControl)
		{
			Point p = PointToClient(Cursor.Position);
			// Tabs of all auto-hide panels are laid end to end along the host's long axis.
			// currOffset is where the current panel's group starts.
			int currOffset = 0;
			Rectangle b = Rectangle.Empty;

			foreach(DockPanel ctrl in Controls)
			{
				if(ctrl.AutoHide)
				{
					for(int i = 0; i <= ctrl.Controls.Count - 1; i++)
					{
						DockControl c = (DockControl)ctrl.Controls[i];
						b = c.TabBounds;
						// Vertical hosts stack groups downward and horizontal hosts stack them
						// rightward.
						if(Dock == DockStyle.Left || Dock == DockStyle.Right)
							b.Offset(0, currOffset);
						else
							b.Offset(currOffset, 0);
						if(b.Contains(p))
						{
							outPanel = ctrl;
							outControl = c;
							return true;
						}
						// Resets b to the un-offset tab bounds, so after the loop b holds the last
						// tab's own extent, which the group advance below uses.
						b = c.TabBounds;
					}

					// The next group starts past the last tab's far edge plus a fixed gap. For
					// example, a last tab with Bottom 60 and a gap of g puts the next group at
					// currOffset + 60 + g.
					if(Dock == DockStyle.Left || Dock == DockStyle.Right)
						currOffset += b.Bottom;
					else
						currOffset += b.Right;

					currOffset += DockPanel.AUTOHIDETABGAP;
				}
			}
			outControl = null;
			outPanel = null;
			return false;
		}

		private void DrawAutoHideButtons(Graphics g)
		{
			int currOffset = 0;
			Rectangle b = Rectangle.Empty;

			foreach(DockPanel ctrl in Controls)
			{
				if(ctrl.AutoHide)
				{
					for(int i = 0; i <= ctrl.Controls.Count - 1; i++)
					{
						DockControl c = (DockControl)ctrl.Controls[i];
						b = c.TabBounds;
						if(Dock == DockStyle.Left || Dock == DockStyle.Right)
							b.Offset(0, currOffset);
						else
							b.Offset(currOffset, 0);

						g.FillRectangle(SystemBrushes.Control, b);
						g.DrawRectangle(SystemPens.ControlDark, b);

						if(c.TabImage != null)
						{
							// The icon is inset from the tab's corner: 3,4 on a Right host, 2,2 on
							// every other edge.
							if(Dock == DockStyle.Right)
								g.DrawImageUnscaled(c.TabImage, b.X + 3, b.Y + 4);
							else if(Dock == DockStyle.Bottom)
								g.DrawImageUnscaled(c.TabImage, b.X + 2, b.Y + 2);
							else if(Dock == DockStyle.Top)
								g.DrawImageUnscaled(c.TabImage, b.X + 2, b.Y + 2);
							else if(Dock == DockStyle.Left)
								g.DrawImageUnscaled(c.TabImage, b.X + 2, b.Y + 2);
						}

						// The label skips the first 22 px of the tab, which the icon occupies, and
						// is drawn vertically on side hosts.
						if(Dock == DockStyle.Left || Dock == DockStyle.Right)
						{
							b.Y += 22;
							b.Height -= 22;
							g.DrawString(c.Text, Font, SystemBrushes.ControlDarkDark, b, SharedDrawing.verticalTabStringFormat);
						}
						else
						{
							b.X += 22;
							b.Width -= 22;
							g.DrawString(c.Text, Font, SystemBrushes.ControlDarkDark, b, SharedDrawing.horizontalTabStringFormat);
						}
						b = c.TabBounds;
					}

					if(Dock == DockStyle.Left || Dock == DockStyle.Right)
						currOffset += b.Bottom;
					else
						currOffset += b.Right;

					currOffset += DockPanel.AUTOHIDETABGAP;
				}
			}
		}
		#endregion
		#region Resizing Code
		/// <summary>
		/// Find the desired resize type based on the outcome of the MouseEventArg.
		/// </summary>
		/// <param name="e"></param>
		private void FindResizeType(MouseEventArgs e)
		{
			Rectangle b = Rectangle.Empty;

			resizeType = ResizeType.None;

			// Edge resizing is not offered in the designer. The grab band is on the side facing
			// the form's interior, for example x ≤ 4 px on a Right host.
			if(!DesignMode)
			{
				// Are we resizing this host?
				if(Dock == DockStyle.Right && e.X <= RESIZEPADDING)
					resizeType = ResizeType.Left;
				if(Dock == DockStyle.Left)
				{
					if(e.X >= ClientRectangle.Width - RESIZEPADDING)
						resizeType = ResizeType.Right;
				}
				if(Dock == DockStyle.Top)
				{
					if(e.Y >= ClientRectangle.Height - RESIZEPADDING)
						resizeType = ResizeType.Bottom;
				}
				if(Dock == DockStyle.Bottom && e.Y <= RESIZEPADDING)
					resizeType = ResizeType.Top;
			}
			// Panel gaps are checked only when no host edge was hit, so the host edge wins where
			// the two overlap.
			if(resizeType == ResizeType.None)
			{
				// Are we resizing a panel contained in this host?
				foreach(DockPanel p in Controls)
				{
					b = p.ResizeBounds;
					if(b.Contains(e.X, e.Y))
					{
						if(Dock == DockStyle.Left || Dock == DockStyle.Right)
							resizeType = ResizeType.UpDown;
						else
							resizeType = ResizeType.LeftRight;
						resizingPanel = p;
						break;
					}
				}
			}

			// HSplit is for dragging vertically (host top or bottom edges, or gaps between stacked
			// panels). VSplit is for dragging horizontally.
			switch(resizeType)
			{
				case ResizeType.Top:
				case ResizeType.Bottom:
				case ResizeType.UpDown:
					Cursor = Cursors.HSplit;
					break;
				case ResizeType.Left:
				case ResizeType.Right:
				case ResizeType.LeftRight:
					Cursor = Cursors.VSplit;
					break;
				default:
					Cursor = Cursors.Default;
					break;
			}
		}
		#endregion
		#region Layout Code

		/// <summary>
		/// Handle Layout Event.
		/// </summary>
		/// <param name="levent"></param>
		protected override void OnLayout(LayoutEventArgs levent)
		{
			// Every normal layout pass rescales the docked panels to fill the host's current
			// length.
			if(!ignoreLayoutChanges)
				SpreadLayout();
		}

		/// <summary>
		/// Prepare for a new topmost panel.
		/// </summary>
		/// <param name="panel">The panel to prepare for.</param>
		internal void PrepareForPanel(DockPanel panel)
		{
			// Computed before the new panel's size is seeded, so the total covers only the panels
			// already hosted.
			int total = GetTotalControlSize();

			ignoreLayoutChanges = true;
			if(Dock == DockStyle.Left || Dock == DockStyle.Right)
			{
				// A panel with no docked size yet starts from its floating size along the stacking
				// axis.
				if(panel.DockedHeight == 0)
						panel.DockedHeight = panel.FloatingHeight;
			}				
			else
			{
				if(panel.DockedWidth == 0)
						panel.DockedWidth = panel.FloatingWidth;
			}

			int actualSize = 0;
			foreach(DockPanel p in Controls)
			{
				// Auto-hidden panels are left out of the total, so they give no room either.
				if(p.AutoHide)
					continue;
				if(Dock == DockStyle.Left || Dock == DockStyle.Right)
				{
					// Each existing panel gives up room in proportion to its share of the total.
					// For example, heights 200 and 100 (total 300) with a new height of 90 give up
					// 60 and 30, ending at 140 and 70.
					actualSize = Convert.ToInt32(((float)p.DockedHeight / (float)total) * panel.DockedHeight);
					// A panel is never driven below zero. It gives up at most its whole size.
					if(p.DockedHeight - actualSize < 0)
						actualSize = p.DockedHeight;
					p.DockedHeight -= actualSize;
				}
				else
				{
					actualSize = Convert.ToInt32(((float)p.DockedWidth / (float)total) * panel.DockedWidth);
					if(p.DockedWidth - actualSize < 0)
						actualSize = p.DockedWidth;
					p.DockedWidth -= actualSize;
				}
			}

			ignoreLayoutChanges = false;
		}

		/// <summary>
		/// Spread panel layouts to fit inside changed bounds.
		/// </summary>
		internal void SpreadLayout()
		{
			// Sizes are scaled so their sum fills the available length. For example, heights 140,
			// 70 and 90 (total 300) in a 600 px host become 280, 140 and 180. Auto-hidden panels
			// are excluded from both total and scaling.
			int total = GetTotalControlSize();
			int avail;
			if(Dock == DockStyle.Left || Dock == DockStyle.Right)
				avail = ClientRectangle.Height;
			else
				avail = ClientRectangle.Width;

			// A zero or negative length, such as before the host is sized, leaves the stored sizes
			// unchanged but still recalculates positions.
			if(avail > 0)
			{
				foreach(DockPanel p in Controls)
				{
					if(!p.AutoHide)
					{
						if(Dock == DockStyle.Left || Dock == DockStyle.Right)
							p.SetDockedHeight(Convert.ToInt32(((float)p.DockedHeight / total) * avail));
						else
							p.SetDockedWidth(Convert.ToInt32(((float)p.DockedWidth / total) * avail));
					}
				}
			}
			CalculateLayout();
		}

		/// <summary>
		/// Returns true when no panel after index offset is docked normally, which is also the case
		/// when only auto-hidden panels follow.
		/// </summary>
		private bool NoMoreShowingPanels(int offset)
		{
			bool found = false;
			for(int i = offset + 1; i < Controls.Count; i++)
			{
				if(!((DockPanel)Controls[i]).AutoHide)
				{
					found = true;
					break;
				}
			}
			return !found;
		}

		private void LayoutPanel(DockPanel panel, int offset, int size, int autoHide)
		{
			Rectangle newBounds;

			// autoHide is the thickness reserved for the tab bar. Panels are inset by
			// RESIZEPADDING on the host's resizable side and by the tab-bar thickness on the outer
			// side.
			switch(Dock)
			{
				case DockStyle.Top:
					newBounds = new Rectangle(offset, autoHide, size, ClientRectangle.Height - RESIZEPADDING - autoHide);
					break;
				case DockStyle.Left:
					newBounds = new Rectangle(autoHide, offset, ClientRectangle.Width - RESIZEPADDING - autoHide, size);
					break;
				case DockStyle.Bottom:
					newBounds = new Rectangle(offset, RESIZEPADDING, size, ClientRectangle.Height - RESIZEPADDING - autoHide);
					break;
				case DockStyle.Right:
				default:
					newBounds = new Rectangle(RESIZEPADDING, offset, ClientRectangle.Width - RESIZEPADDING - autoHide, size);
					break;
			}
			panel.Bounds = newBounds;

			// The final panel and the open auto-hide panel get no grab strip, so there is no gap
			// to drag after them.
			if((Controls.IndexOf(panel) == Controls.Count - 1) || (panel == VisiblePanel))
				panel.ResizeBounds = Rectangle.Empty;
			else
			{
				// The strip is INNERRESIZEPADDING thick and sits right after the panel. For
				// example, a panel at Y 0 with height 140 gets a strip at Y 140 with height 3.
				if(Dock == DockStyle.Left || Dock == DockStyle.Right)
				{
					newBounds.Y = newBounds.Bottom;
					newBounds.Height = INNERRESIZEPADDING;
					panel.ResizeBounds = newBounds;
				}
				else
				{
					newBounds.X = newBounds.Right;
					newBounds.Width = INNERRESIZEPADDING;
					panel.ResizeBounds = newBounds;
				}
			}
		}

		/// <summary>
		/// Has a side effect: any docked panel whose size along the stacking axis is zero is seeded
		/// from its floating size before being summed.
		/// </summary>
		private int GetTotalControlSize()
		{
			int total = 0;
			foreach(DockPanel p in Controls)
			{
				if(!p.AutoHide)
				{
					if(Dock == DockStyle.Left || Dock == DockStyle.Right)
					{
						if(p.DockedHeight == 0)
							p.DockedHeight = p.FloatingHeight;
						total += p.DockedHeight;
					}				
					else
					{
						if(p.DockedWidth == 0)
							p.DockedWidth = p.FloatingWidth;
						total += p.DockedWidth;
					}
				}
			}

			return total;
		}
		#endregion

		/// <summary>
		/// Keeps the child list to DockPanels only and keeps the shared layout info in step with
		/// what is added.
		/// </summary>
		private class DockHostControlCollection : ControlCollection
		{
			private DockHost owner = null;
			public DockHostControlCollection(Control owner) : base(owner)
			{
				this.owner = (DockHost)owner;
			}

			public override void Add(Control value)
			{
				// Anything other than a DockPanel is rejected before it joins the collection.
				if(!(value is DockPanel))
					throw new ArgumentException("Only DockPanel instances can be added to this control.");

				base.Add (value);

				// Adds the panel's docked controls to the shared list, skipping any already
				// recorded, so repeated adds make no duplicates.
				foreach(DockControl c in ((DockPanel)value).Controls)
				{
					if(!owner.layoutInfo.Controls.Contains(c))
						owner.layoutInfo.Controls.Add(c);
				}

				owner.CalculateLayout();
			}

			public override void AddRange(Control[] controls)
			{
				// Every item is checked first, so one bad item rejects the whole batch before
				// anything is added.
				foreach(Control ctrl in controls)
				{
					if(!(ctrl is DockPanel))
						throw new ArgumentException("Only DockPanel instances can be added to this control.");
				}

				// Room is carved out for each incoming panel while the existing panels are still
				// the only children, then the batch is added and laid out once.
				foreach(Control ctrl in controls)
					owner.PrepareForPanel((DockPanel)ctrl);

				base.AddRange (controls);
				owner.CalculateLayout();
			}

			/// <summary>
			/// The panel's position and host are stored before removal, since its index is no
			/// longer available afterwards.
			/// </summary>
			public override void Remove(Control value)
			{
				((DockPanel)value).LastOffset = IndexOf(value);
				((DockPanel)value).LastHost = owner;
				base.Remove (value);
			}
		}

		/// <summary>
		/// Moves this host's recorded controls into the other host's layout info, skipping
		/// duplicates, then adopts that instance and passes it to each panel. The two hosts then
		/// share one list.
		/// </summary>
		private void DiscoverHost(DockHost host)
		{
			if(host.layoutInfo != layoutInfo)
			{
				foreach(DockControl ctrl in layoutInfo.Controls)
				{
					if(!host.LayoutInfo.Controls.Contains(ctrl))
						host.LayoutInfo.Controls.Add(ctrl);
				}
				// The old list is emptied so no control stays recorded in an instance that is no
				// longer shared.
				layoutInfo.Controls.Clear();
				layoutInfo = host.layoutInfo;
				foreach(DockPanel p in Controls)
					p.SetLayoutInfo(layoutInfo);
			}
		}

		/// <summary>
		/// Handle visible state changes.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged (e);
			// At runtime a host with no panels hides itself whenever its visibility changes. In
			// the designer it stays visible so it can be edited.
			if(Controls.Count == 0 && !DesignMode)
				Visible = false;
		}

		/// <summary>
		/// Handle parent change events.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnParentChanged(EventArgs e)
		{
			base.OnParentChanged (e);

			if(Parent == null)
				return;

			// Only a Form parent is recorded as the owner. Other containers leave OwnerForm
			// unchanged.
			if(Parent is Form)
				layoutInfo.OwnerForm = (Form)Parent;

			// Each sibling host merges into this one's shared layout info. After the loop, all
			// hosts on the parent point at one instance.
			foreach(Control ctrl in Parent.Controls)
			{
				if(ctrl is DockHost && ctrl != this)
					DiscoverHost((DockHost)ctrl);
			}

			// Runs after the merge, so each edge is recorded in the shared instance. If two hosts
			// share an edge, the later one in the parent's order is the one kept.
			foreach(Control ctrl in Parent.Controls)
			{
				if(ctrl is DockHost)
				{
					switch(ctrl.Dock)
					{
						case DockStyle.Bottom:
							layoutInfo.BottomDock = (DockHost)ctrl;
							break;
						case DockStyle.Left:
							layoutInfo.LeftDock = (DockHost)ctrl;
							break;
						case DockStyle.Right:
							layoutInfo.RightDock = (DockHost)ctrl;
							break;
						case DockStyle.Top:
							layoutInfo.TopDock = (DockHost)ctrl;
							break;
					}
				}
			}
		}
	}

	/// <summary>
	/// Designer class for DockHosts.
	/// </summary>
	class DockHostDesigner : ParentControlDesigner
	{
		private DockHost dockHost;
		private DesignerVerb addPanel;

		/// <summary>
		/// Create a new DockHostDesigner.
		/// </summary>
		public DockHostDesigner()
		{
			addPanel = new DesignerVerb("&Add Panel", new EventHandler(OnAddPanel));
		}

		/// <summary>
		/// Overide so host cannot be hidden.
		/// </summary>
		public bool Visible
		{
			get
			{
				return true;
			}
			set
			{}
		}

		#region Menu Verbs

		private void OnAddPanel(object sender, EventArgs e)
		{
			IDesignerHost host = (IDesignerHost)GetService(typeof(IDesignerHost));
			// Creating the panel and adding it to the host happen inside one designer transaction.
			DesignerTransaction dt = host.CreateTransaction("Add Docked Panel");

			DockPanel panel = (DockPanel)host.CreateComponent(typeof(DockPanel));
			dockHost.Controls.Add(panel);

			dt.Commit();
		}
		#endregion

		/// <summary>
		/// Handle initialisation.
		/// </summary>
		/// <param name="component"></param>
		public override void Initialize(IComponent component)
		{
			base.Initialize (component);
			dockHost = (DockHost)Control;
		}

		/// <summary>
		/// Handle verbs.
		/// </summary>
		public override DesignerVerbCollection Verbs
		{
			get
			{
				return new DesignerVerbCollection(new DesignerVerb[]{addPanel});
			}
		}
		
		/// <summary>
		/// Ensure host is visible.
		/// </summary>
		/// <param name="properties"></param>
		protected override void PreFilterProperties(IDictionary properties)
		{
			base.PreFilterProperties (properties);
			// The host's Visible property is rerouted to this designer's Visible, so setting it in
			// the property grid never hides the host at design time.
			properties["Visible"] = TypeDescriptor.CreateProperty(typeof(DockHostDesigner), (PropertyDescriptor)properties["Visible"], new Attribute[0]);
		}
	}
}
