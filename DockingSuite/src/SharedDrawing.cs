using System;
using System.Drawing;
using System.Windows.Forms;

namespace DockingSuite
{
	/// <summary>
	/// Drawing code and string formats shared by DockHost and DockPanel.
	/// </summary>
	internal class SharedDrawing
	{
		// The text of auto-hide tabs on Left and Right hosts runs top to bottom.
		internal static readonly StringFormat verticalTabStringFormat = CreateTabStringFormat(StringFormatFlags.NoWrap | StringFormatFlags.DirectionVertical);
		// The text of auto-hide tabs on Top and Bottom hosts.
		internal static readonly StringFormat horizontalTabStringFormat = CreateTabStringFormat(StringFormatFlags.NoWrap);

		// The colours of a panel that belongs to no layout yet.
		private static readonly UIColours defaultColours = new UIColours();

		// The colours a panel is drawn with: its layout's, or the defaults while it has none.
		internal static UIColours ColoursOf(DockPanel panel)
		{
			return panel.layoutInfo != null ? panel.layoutInfo.Colors : defaultColours;
		}

		private static StringFormat CreateTabStringFormat(StringFormatFlags flags)
		{
			StringFormat format = new StringFormat(flags);
			format.Trimming = StringTrimming.EllipsisCharacter;
			format.LineAlignment = StringAlignment.Center;
			return format;
		}

		/// <summary>
		/// Draws the caption across the top of a panel: the selected tab's text, the close button
		/// and, when the panel is docked, the auto-hide pin.
		/// </summary>
		/// <param name="g">The panel's graphics.</param>
		/// <param name="panel">The panel to draw the caption of.</param>
		/// <param name="buttonPressed">True while the mouse button is down on a caption button.</param>
		/// <param name="active">True when the panel holds the focus.</param>
		/// <param name="docked">True when the panel sits in a DockHost.</param>
		internal static void DrawCaption(Graphics g, DockPanel panel, bool buttonPressed, bool active, bool docked)
		{
			UIColours colours = ColoursOf(panel);
			Rectangle caption = new Rectangle(0, 0, panel.ClientRectangle.Width, DockPanel.CAPTIONHEIGHT);

			Brush back = new SolidBrush(active ? colours.ActiveCaption : colours.InactiveCaption);
			g.FillRectangle(back, caption);
			back.Dispose();

			Color textColour = active ? colours.ActiveCaptionText : colours.InactiveCaptionText;
			string text = panel.SelectedTab != null ? panel.SelectedTab.Text : panel.Text;
			Rectangle close = panel.CloseBounds;
			Rectangle pin = panel.AutoHideBounds;
			Rectangle textBounds = caption;
			textBounds.X += 3;
			textBounds.Width = (docked ? pin.Left : close.Left) - textBounds.X;
			Brush textBrush = new SolidBrush(textColour);
			g.DrawString(text, panel.Font, textBrush, textBounds, horizontalTabStringFormat);
			textBrush.Dispose();

			Pen pen = new Pen(textColour);
			DrawButtonFrame(g, close, panel.CloseHover, buttonPressed && panel.CloseHover);
			int cx = close.X + close.Width / 2;
			int cy = close.Y + close.Height / 2;
			g.DrawLine(pen, cx - 3, cy - 3, cx + 3, cy + 3);
			g.DrawLine(pen, cx - 3, cy + 3, cx + 3, cy - 3);

			if (docked)
			{
				DrawButtonFrame(g, pin, panel.AutoHideHover, buttonPressed && panel.AutoHideHover);
				int px = pin.X + pin.Width / 2;
				int py = pin.Y + pin.Height / 2;
				if (panel.AutoHide)
				{
					// A pin lying on its side: the panel slides away when the mouse leaves it.
					g.DrawRectangle(pen, px - 2, py - 3, 5, 5);
					g.DrawLine(pen, px - 5, py, px - 2, py);
				}
				else
				{
					// A pin stuck in: the panel stays docked.
					g.DrawRectangle(pen, px - 3, py - 4, 5, 5);
					g.DrawLine(pen, px - 5, py + 1, px + 3, py + 1);
					g.DrawLine(pen, px - 1, py + 1, px - 1, py + 5);
				}
			}
			pen.Dispose();
		}

		private static void DrawButtonFrame(Graphics g, Rectangle bounds, bool hover, bool pressed)
		{
			if (pressed)
			{
				g.FillRectangle(SystemBrushes.ControlDark, bounds);
				ControlPaint.DrawBorder3D(g, bounds, Border3DStyle.SunkenOuter);
			}
			else if (hover)
			{
				g.FillRectangle(SystemBrushes.ControlLight, bounds);
				ControlPaint.DrawBorder3D(g, bounds, Border3DStyle.RaisedInner);
			}
		}
	}

	/// <summary>
	/// A bar drawn on the screen by inverting it, so drawing it again erases it: the new place of
	/// a split or a host's edge while it is dragged.
	/// </summary>
	internal class ReversibleBar
	{
		private bool shown = false;
		private Rectangle bounds = Rectangle.Empty;

		/// <summary>
		/// Moves the bar to the given screen rectangle.
		/// </summary>
		internal void Show(Rectangle bar)
		{
			if (shown && bar == bounds)
				return;
			Erase();
			bounds = bar;
			Draw(bounds);
			shown = true;
		}

		/// <summary>
		/// Takes the bar off the screen.
		/// </summary>
		internal void Erase()
		{
			if (shown)
			{
				Draw(bounds);
				shown = false;
			}
		}

		private static void Draw(Rectangle bar)
		{
			try
			{
				ControlPaint.FillReversibleRectangle(bar, Color.Black);
			}
			catch (NotImplementedException)
			{
				// Some platforms cannot draw on the screen; resizing works without the bar.
			}
		}
	}
}
