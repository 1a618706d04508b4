using System;
using System.Drawing;
using System.Windows.Forms;

namespace DockingSuite
{
	/// <summary>
	/// Moves the inner edge of a DockHost, changing its width (Left and Right hosts) or height (Top and Bottom hosts).
	/// </summary>
	internal class HostResizing
	{
		// The depth of the edge bar drawn while resizing.
		private const int EDGESIZE = 4;

		private DockHost host;
		private Point start;
		private Point current;

		// The edge bar currently drawn on the screen.
		private ReversibleBar screenBar = new ReversibleBar();

		/// <summary>
		/// Start moving the inner edge of a host.
		/// </summary>
		/// <param name="start">The mouse position, in host client coordinates, where the drag began.</param>
		/// <param name="host">The host to resize.</param>
		public HostResizing(Point start, DockHost host)
		{
			this.start = start;
			this.current = start;
			this.host = host;
		}

		/// <summary>
		/// Follow the mouse and show where the edge would go.
		/// </summary>
		/// <param name="p">The mouse position in host client coordinates.</param>
		public void MouseMove(Point p)
		{
			current = p;
			if (host == null)
				return;

			int size = GetNewSize();
			Rectangle bounds = host.RectangleToScreen(host.ClientRectangle);
			Rectangle bar;
			switch (host.Dock)
			{
				case DockStyle.Left:
					bar = new Rectangle(bounds.Left + size - EDGESIZE, bounds.Top, EDGESIZE, bounds.Height);
					break;
				case DockStyle.Top:
					bar = new Rectangle(bounds.Left, bounds.Top + size - EDGESIZE, bounds.Width, EDGESIZE);
					break;
				case DockStyle.Bottom:
					bar = new Rectangle(bounds.Left, bounds.Bottom - size, bounds.Width, EDGESIZE);
					break;
				case DockStyle.Right:
				default:
					bar = new Rectangle(bounds.Right - size, bounds.Top, EDGESIZE, bounds.Height);
					break;
			}
			screenBar.Show(bar);
		}

		/// <summary>
		/// Give the host its new size and spread its panels over it.
		/// </summary>
		public void Commit()
		{
			screenBar.Erase();
			if (host == null)
				return;

			int size = GetNewSize();
			if (host.Dock == DockStyle.Left || host.Dock == DockStyle.Right)
				host.Width = size;
			else
				host.Height = size;
			host.SpreadLayout();
		}

		/// <summary>
		/// Gets the size the host would have for the current mouse position,
		/// at least DockHost.DOCKTOLERANCE and at most the host's MaximumSize.
		/// </summary>
		private int GetNewSize()
		{
			int size;
			switch (host.Dock)
			{
				case DockStyle.Left:
					size = host.Width + (current.X - start.X);
					break;
				case DockStyle.Top:
					size = host.Height + (current.Y - start.Y);
					break;
				case DockStyle.Bottom:
					size = host.Height - (current.Y - start.Y);
					break;
				case DockStyle.Right:
				default:
					size = host.Width - (current.X - start.X);
					break;
			}
			if (size > host.MaximumSize)
				size = host.MaximumSize;
			if (size < DockHost.DOCKTOLERANCE)
				size = DockHost.DOCKTOLERANCE;
			return size;
		}
	}
}
