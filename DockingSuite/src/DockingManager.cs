using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;

namespace DockingSuite
{
	/// <summary>
	/// Follows the mouse while a panel (by its caption) or a tab is dragged, works out where it
	/// would go if it were dropped now and shows that place as a frame on screen.
	/// </summary>
	internal class DockingManager
	{
		private const int WM_KEYDOWN = 0x100;
		private const int VK_ESCAPE = 0x1B;

		/// <summary>
		/// The place where a dragged panel or tab would go if it were dropped now.
		/// </summary>
		internal class DockTarget
		{
			private DockHost host;
			private DockPanel panel;
			private int offset;
			private Rectangle bounds;

			/// <summary>
			/// Create a new DockTarget.
			/// </summary>
			/// <param name="host">The host to dock into, or null.</param>
			/// <param name="panel">The panel whose tabs to join, or null.</param>
			/// <param name="offset">The index among the host's panels or the panel's tabs.</param>
			/// <param name="bounds">The screen rectangle of the target.</param>
			internal DockTarget(DockHost host, DockPanel panel, int offset, Rectangle bounds)
			{
				this.host = host;
				this.panel = panel;
				this.offset = offset;
				this.bounds = bounds;
			}

			/// <summary>
			/// Gets the host to dock into, or null if the target is a panel or floating.
			/// </summary>
			public DockHost Host
			{
				get { return host; }
			}

			/// <summary>
			/// Gets the panel whose tabs to join, or null if the target is a host or floating.
			/// </summary>
			public DockPanel Panel
			{
				get { return panel; }
			}

			/// <summary>
			/// Gets the index where the panel goes among the host's panels, or where the tabs go among the panel's tabs.
			/// </summary>
			public int Offset
			{
				get { return offset; }
			}

			/// <summary>
			/// Gets the screen rectangle of the target (for a floating target the bounds of the new floating form).
			/// </summary>
			public Rectangle Bounds
			{
				get { return bounds; }
			}
		}

		/// <summary>
		/// Watches for the Escape key while a drag is going on.
		/// </summary>
		private class EscapeFilter : IMessageFilter
		{
			private DockingManager owner;

			public EscapeFilter(DockingManager owner)
			{
				this.owner = owner;
			}

			public bool PreFilterMessage(ref Message m)
			{
				if (m.Msg == WM_KEYDOWN && ((int)(long)m.WParam & 0xFFFF) == VK_ESCAPE)
				{
					owner.Cancel();
					// Only swallow the key while the mouse is really down.
					return (Control.MouseButtons & MouseButtons.Left) == MouseButtons.Left;
				}
				return false;
			}
		}

		// The host the dragged panel is docked in (null for a tab drag or a floating panel).
		private DockHost host;
		// The panel being dragged, or whose selected tab is being dragged.
		private DockPanel panel;
		private DockLayoutInfo layoutInfo;
		private int floatingWidth;
		private int floatingHeight;
		// True when a tab is dragged rather than the whole panel.
		private bool tabDrag;

		private DockTarget target = null;
		private bool cancelled = false;
		private bool finished = false;

		// The first point given to MouseMove; the drag starts when the mouse gets far enough from it.
		private bool haveFirstPoint = false;
		private Point firstPoint = Point.Empty;
		private bool started = false;

		// The frame currently drawn on the screen.
		private bool frameShown = false;
		private Rectangle lastFrame = Rectangle.Empty;

		private EscapeFilter escapeFilter = null;

		/// <summary>
		/// Start a drag.
		/// </summary>
		/// <param name="host">The host of the dragged panel; null for a tab drag or a floating panel.</param>
		/// <param name="panel">The panel being dragged, or whose selected tab is being dragged.</param>
		/// <param name="layoutInfo">The layout holding the hosts and floating panels that can be dropped on.</param>
		/// <param name="floatingWidth">The width of the floating form if the drop is nowhere.</param>
		/// <param name="floatingHeight">The height of the floating form if the drop is nowhere.</param>
		public DockingManager(DockHost host, DockPanel panel, DockLayoutInfo layoutInfo, int floatingWidth, int floatingHeight)
		{
			this.host = host;
			this.panel = panel;
			this.layoutInfo = layoutInfo;
			if (this.layoutInfo == null && host != null)
				this.layoutInfo = host.LayoutInfo;
			this.floatingWidth = floatingWidth;
			this.floatingHeight = floatingHeight;
			this.tabDrag = (host == null && panel != null && panel.draggingTab);

			escapeFilter = new EscapeFilter(this);
			Application.AddMessageFilter(escapeFilter);
		}

		/// <summary>
		/// Gets whether the drag was cancelled with the Escape key.
		/// </summary>
		public bool Cancelled
		{
			get { return cancelled; }
		}

		/// <summary>
		/// Gets where the panel or tab would go; null until the mouse has really moved (or after a cancel).
		/// </summary>
		public DockTarget Target
		{
			get { return target; }
		}

		/// <summary>
		/// Follow the mouse.
		/// </summary>
		/// <param name="screenPoint">The mouse position in screen coordinates.</param>
		public void MouseMove(Point screenPoint)
		{
			if (finished || cancelled)
				return;

			if (!started)
			{
				if (!haveFirstPoint)
				{
					firstPoint = screenPoint;
					haveFirstPoint = true;
					return;
				}
				Size dragSize = SystemInformation.DragSize;
				if (Math.Abs(screenPoint.X - firstPoint.X) <= dragSize.Width && Math.Abs(screenPoint.Y - firstPoint.Y) <= dragSize.Height)
					return;
				started = true;
			}

			target = FindTarget(screenPoint);
			ShowFrame(target.Bounds);
		}

		/// <summary>
		/// Remove the frame from the screen, if one is showing.
		/// </summary>
		public void EraseLastRectangle()
		{
			if (frameShown)
			{
				DrawFrame(lastFrame);
				frameShown = false;
			}
		}

		/// <summary>
		/// End the drag: remove the frame and stop watching for Escape. Target keeps its value.
		/// Can be called more than once.
		/// </summary>
		public void Commit()
		{
			if (finished)
				return;
			finished = true;
			EraseLastRectangle();
			RemoveFilter();
		}

		/// <summary>
		/// Cancel the drag: remove the frame, forget the target and stop watching for Escape.
		/// </summary>
		internal void Cancel()
		{
			if (finished || cancelled)
			{
				RemoveFilter();
				return;
			}
			cancelled = true;
			target = null;
			EraseLastRectangle();
			RemoveFilter();
		}

		private void RemoveFilter()
		{
			if (escapeFilter != null)
			{
				Application.RemoveMessageFilter(escapeFilter);
				escapeFilter = null;
			}
		}

		#region Frame Drawing

		private void ShowFrame(Rectangle bounds)
		{
			if (frameShown && bounds == lastFrame)
				return;
			EraseLastRectangle();
			if (bounds.Width > 0 && bounds.Height > 0)
			{
				lastFrame = bounds;
				DrawFrame(lastFrame);
				frameShown = true;
			}
		}

		private static void DrawFrame(Rectangle bounds)
		{
			try
			{
				ControlPaint.DrawReversibleFrame(bounds, SystemColors.Control, FrameStyle.Thick);
			}
			catch (NotImplementedException)
			{
				// Some platforms cannot draw on the screen; the drag works without the frame.
			}
		}
		#endregion

		#region Target Finding

		/// <summary>
		/// Work out the target under a screen point.
		/// </summary>
		/// <param name="p">The screen point.</param>
		/// <returns>The target; never null.</returns>
		private DockTarget FindTarget(Point p)
		{
			int pos;

			// Floating panels are over the form, so look at them first.
			if (layoutInfo != null)
			{
				foreach (DockPanel other in layoutInfo.FloatingPanels)
				{
					if (other == panel || other.floatForm == null || !other.floatForm.Visible || !other.Visible)
						continue;
					pos = other.GetPotentialExternalTabPosition(p);
					if (pos != -1)
						return new DockTarget(null, other, pos, other.RectangleToScreen(other.ClientRectangle));
					if (other.floatForm.Bounds.Contains(p))
						return FloatingTarget(p);
				}
			}

			ArrayList hosts = GetHosts();

			// The tab strips of the docked panels.
			foreach (DockHost h in hosts)
			{
				if (!h.Visible)
					continue;
				foreach (DockPanel other in h.Controls)
				{
					if (other == panel || other.AutoHide || !other.Visible)
						continue;
					pos = other.GetPotentialExternalTabPosition(p);
					if (pos != -1)
						return new DockTarget(null, other, pos, other.RectangleToScreen(other.ClientRectangle));
				}
			}

			// The hosts that are showing.
			foreach (DockHost h in hosts)
			{
				if (!h.Visible || h.Width <= 0 || h.Height <= 0)
					continue;
				Rectangle hostBounds = h.RectangleToScreen(h.ClientRectangle);
				if (hostBounds.Contains(p))
					return new DockTarget(h, null, GetOffset(h, p), hostBounds);
			}

			// The hosts that are hidden because they are empty: a band along their side of the form.
			foreach (DockHost h in hosts)
			{
				if (h.Controls.Count != 0)
					continue;
				Rectangle band = GetHiddenHostBand(h);
				if (band.Contains(p))
					return new DockTarget(h, null, 0, band);
			}

			return FloatingTarget(p);
		}

		/// <summary>
		/// Make a floating target at a screen point, placed as DockPanel.CreateFloatingForm places a floating form.
		/// </summary>
		private DockTarget FloatingTarget(Point p)
		{
			Rectangle bounds = new Rectangle(p.X - floatingWidth / 2, p.Y - SystemInformation.ToolWindowCaptionHeight / 2,
				floatingWidth, floatingHeight);
			return new DockTarget(null, null, 0, bounds);
		}

		/// <summary>
		/// Gets the hosts a panel can be dropped into.
		/// </summary>
		private ArrayList GetHosts()
		{
			ArrayList hosts = new ArrayList();
			if (layoutInfo != null)
			{
				AddHost(hosts, layoutInfo.LeftDock);
				AddHost(hosts, layoutInfo.RightDock);
				AddHost(hosts, layoutInfo.TopDock);
				AddHost(hosts, layoutInfo.BottomDock);
			}
			AddHost(hosts, host);
			return hosts;
		}

		private static void AddHost(ArrayList hosts, DockHost h)
		{
			if (h != null && !h.IsDisposed && !hosts.Contains(h))
				hosts.Add(h);
		}

		/// <summary>
		/// Gets the screen band, DockHost.DOCKTOLERANCE deep, along the side of the form where a hidden host would show.
		/// </summary>
		private Rectangle GetHiddenHostBand(DockHost h)
		{
			Control parent = h.Parent;
			if (parent == null && layoutInfo != null)
				parent = layoutInfo.OwnerForm;
			if (parent == null || !parent.Visible || parent.IsDisposed)
				return Rectangle.Empty;

			Rectangle area = parent.RectangleToScreen(parent.ClientRectangle);
			switch (h.Dock)
			{
				case DockStyle.Left:
					return new Rectangle(area.Left, area.Top, DockHost.DOCKTOLERANCE, area.Height);
				case DockStyle.Right:
					return new Rectangle(area.Right - DockHost.DOCKTOLERANCE, area.Top, DockHost.DOCKTOLERANCE, area.Height);
				case DockStyle.Top:
					return new Rectangle(area.Left, area.Top, area.Width, DockHost.DOCKTOLERANCE);
				case DockStyle.Bottom:
					return new Rectangle(area.Left, area.Bottom - DockHost.DOCKTOLERANCE, area.Width, DockHost.DOCKTOLERANCE);
			}
			return Rectangle.Empty;
		}

		/// <summary>
		/// Gets the index where the panel would go among a host's panels, by the position of a screen point along the host.
		/// When a whole panel is dragged it is left out of the count, so for its own host the index is its new index.
		/// </summary>
		private int GetOffset(DockHost h, Point p)
		{
			bool vertical = (h.Dock == DockStyle.Left || h.Dock == DockStyle.Right);
			int index = 0;

			foreach (DockPanel other in h.Controls)
			{
				if (other == panel && !tabDrag)
					continue;
				if (!other.AutoHide)
				{
					Rectangle b = other.RectangleToScreen(other.ClientRectangle);
					if (vertical)
					{
						if (p.Y < b.Top + b.Height / 2)
							return index;
					}
					else
					{
						if (p.X < b.Left + b.Width / 2)
							return index;
					}
				}
				index++;
			}
			return index;
		}
		#endregion
	}
}
