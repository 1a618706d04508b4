using System;
using System.Drawing;
using System.Windows.Forms;

namespace DockingSuite
{
	public partial class DockHost
	{
		// True while CalculateLayout runs, so the layout events it causes don't start it again;
		// layoutAgain asks it to run once more when such an event changed the panels' sizes.
		private bool calculatingLayout = false;
		private bool layoutAgain = false;

		/// <summary>
		/// Lays out the panels of this host: the docked ones one after another along the host,
		/// the auto-hidden ones as tabs on the host's outer edge, and the auto-hidden panel that
		/// is showing (VisiblePanel) over the whole host.
		/// </summary>
		internal void CalculateLayout()
		{
			if(calculatingLayout)
			{
				layoutAgain = true;
				return;
			}
			calculatingLayout = true;
			try
			{
				layoutAgain = true;
				for(int pass = 0; pass < 3 && layoutAgain; pass++)
				{
					layoutAgain = false;
					DoCalculateLayout();
				}
			}
			finally
			{
				calculatingLayout = false;
			}
		}

		private void DoCalculateLayout()
		{
			bool vertical = (Dock == DockStyle.Left || Dock == DockStyle.Right);
			bool anyAutoHide = false;
			bool anyShowing = false;

			foreach(DockPanel p in Controls)
			{
				if(p.AutoHide)
					anyAutoHide = true;
				else
					anyShowing = true;
			}

			// A host shows while it holds panels.
			if(!DesignMode && Controls.Count > 0 && !Visible)
				Visible = true;
			if(!DesignMode && Controls.Count == 0 && Visible)
				Visible = false;

			// A host left with only auto-hidden panels shrinks to its tab strip, and gets its
			// size back when a panel docks again or while an auto-hidden panel shows.
			if(Controls.Count > 0 && !anyShowing)
			{
				if(!collapsed)
				{
					lastSize = vertical ? Width : Height;
					collapsed = true;
				}
				SetAcrossSize(VisiblePanel != null ? lastSize : DockPanel.AUTOHIDETABSIZE);
			}
			else if(collapsed)
			{
				collapsed = false;
				SetAcrossSize(lastSize);
				lastSize = -1;
			}

			showAutoHideBar = anyAutoHide;
			int autoHide = anyAutoHide ? DockPanel.AUTOHIDETABSIZE : 0;
			Rectangle cr = ClientRectangle;
			switch(Dock)
			{
				case DockStyle.Left:
					autoHideBounds = new Rectangle(0, 0, autoHide, cr.Height);
					break;
				case DockStyle.Top:
					autoHideBounds = new Rectangle(0, 0, cr.Width, autoHide);
					break;
				case DockStyle.Bottom:
					autoHideBounds = new Rectangle(0, cr.Height - autoHide, cr.Width, autoHide);
					break;
				default:
					autoHideBounds = new Rectangle(cr.Width - autoHide, 0, autoHide, cr.Height);
					break;
			}

			int length = vertical ? cr.Height : cr.Width;
			int offset = 0;
			for(int i = 0; i < Controls.Count; i++)
			{
				DockPanel p = (DockPanel)Controls[i];
				if(p.AutoHide)
				{
					p.ResizeBounds = Rectangle.Empty;
					if(p != VisiblePanel)
						p.Visible = false;
					p.CalculateTabBounds();
					continue;
				}

				// The showing auto-hidden panel covers the docked ones.
				p.Visible = (VisiblePanel == null);
				int size = vertical ? p.DockedHeight : p.DockedWidth;
				if(NoMoreShowingPanels(i))
					size = length - offset;
				if(size < 0)
					size = 0;
				LayoutPanel(p, offset, size, autoHide);
				offset += size + INNERRESIZEPADDING;
			}

			if(VisiblePanel != null)
			{
				LayoutPanel(VisiblePanel, 0, length, autoHide);
				VisiblePanel.Visible = true;
			}

			Invalidate();
		}

		/// <summary>
		/// Stop the auto-hide timer with the host, so it doesn't tick on a disposed host.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if(disposing)
				autoHideTimer.Dispose();
			base.Dispose(disposing);
		}

		// Sets the host's size across its side of the form: the width of a Left or Right host,
		// the height of a Top or Bottom one.
		private void SetAcrossSize(int size)
		{
			if(size < 0)
				return;
			if(Dock == DockStyle.Left || Dock == DockStyle.Right)
				Width = size;
			else
				Height = size;
		}
	}
}
