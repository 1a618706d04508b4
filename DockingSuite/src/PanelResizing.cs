using System;
using System.Drawing;
using System.Windows.Forms;

namespace DockingSuite
{
	/// <summary>
	/// Moves the split between a docked panel and the next showing panel of its host.
	/// </summary>
	internal class PanelResizing
	{
		/// <summary>
		/// The smallest size a panel can be given along its host.
		/// </summary>
		internal const int MINIMUMSIZE = DockPanel.CAPTIONHEIGHT + 5;

		// The depth of the split bar drawn while resizing.
		private const int SPLITSIZE = 3;

		private DockHost host;
		private DockPanel panel;
		private Point start;
		private Point current;

		// The bar drawn on the screen while resizing.
		private ReversibleBar screenBar = new ReversibleBar();

		/// <summary>
		/// Start moving the split after a panel.
		/// </summary>
		/// <param name="start">The mouse position, in host client coordinates, where the drag began.</param>
		/// <param name="host">The host of the panel.</param>
		/// <param name="panel">The panel whose split (the gap after it) is moved.</param>
		public PanelResizing(Point start, DockHost host, DockPanel panel)
		{
			this.start = start;
			this.current = start;
			this.host = host;
			this.panel = panel;
		}

		/// <summary>
		/// Follow the mouse and show where the split would go.
		/// </summary>
		/// <param name="p">The mouse position in host client coordinates.</param>
		public void MouseMove(Point p)
		{
			current = p;
			if (panel == null || host == null)
				return;

			int delta = GetDelta();
			Rectangle bar = panel.ResizeBounds;
			if (IsVertical)
			{
				if (bar.IsEmpty)
					bar = new Rectangle(panel.Left, panel.Bottom, panel.Width, SPLITSIZE);
				bar.Offset(0, delta);
			}
			else
			{
				if (bar.IsEmpty)
					bar = new Rectangle(panel.Right, panel.Top, SPLITSIZE, panel.Height);
				bar.Offset(delta, 0);
			}
			screenBar.Show(host.RectangleToScreen(bar));
		}

		/// <summary>
		/// Move the split: the panel grows or shrinks and the next showing panel takes the difference.
		/// </summary>
		public void Commit()
		{
			screenBar.Erase();
			if (panel == null || host == null)
				return;

			DockPanel next = GetNextShowingPanel();
			int delta = GetDelta();
			if (next != null && delta != 0)
			{
				if (IsVertical)
				{
					panel.SetDockedHeight(panel.DockedHeight + delta);
					next.SetDockedHeight(next.DockedHeight - delta);
				}
				else
				{
					panel.SetDockedWidth(panel.DockedWidth + delta);
					next.SetDockedWidth(next.DockedWidth - delta);
				}
			}
			host.CalculateLayout();
		}

		/// <summary>
		/// Gets whether the panels of the host are stacked from top to bottom.
		/// </summary>
		private bool IsVertical
		{
			get { return host.Dock == DockStyle.Left || host.Dock == DockStyle.Right; }
		}

		/// <summary>
		/// Gets the next panel of the host after ours that is not auto hidden.
		/// </summary>
		private DockPanel GetNextShowingPanel()
		{
			int index = host.Controls.IndexOf(panel);
			if (index < 0)
				return null;
			for (int i = index + 1; i < host.Controls.Count; i++)
			{
				DockPanel p = (DockPanel)host.Controls[i];
				if (!p.AutoHide)
					return p;
			}
			return null;
		}

		/// <summary>
		/// Gets how far the split moves, limited so neither panel goes below MINIMUMSIZE.
		/// </summary>
		private int GetDelta()
		{
			DockPanel next = GetNextShowingPanel();
			if (next == null)
				return 0;

			int delta;
			int size;
			int nextSize;
			if (IsVertical)
			{
				delta = current.Y - start.Y;
				size = panel.DockedHeight;
				nextSize = next.DockedHeight;
			}
			else
			{
				delta = current.X - start.X;
				size = panel.DockedWidth;
				nextSize = next.DockedWidth;
			}

			// A panel already below the minimum is not made smaller, nor forced to grow.
			int lowest = Math.Min(0, MINIMUMSIZE - size);
			int highest = Math.Max(0, nextSize - MINIMUMSIZE);
			if (delta < lowest)
				delta = lowest;
			if (delta > highest)
				delta = highest;
			return delta;
		}
	}
}
