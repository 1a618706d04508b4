using System;
using System.Drawing;
using System.Windows.Forms;

namespace DockingSuite
{
	/// <summary>
	/// The small tool window that holds a floating (undocked) DockPanel.
	/// </summary>
	internal class FloatForm : Form
	{
		// The panel this form was made for.
		private DockPanel panel;

		/// <summary>
		/// Create a new FloatForm for a panel. The caller adds the panel to the form.
		/// </summary>
		/// <param name="panel">The panel that floats in this form.</param>
		public FloatForm(DockPanel panel)
		{
			this.panel = panel;

			FormBorderStyle = FormBorderStyle.SizableToolWindow;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.Manual;
			MinimizeBox = false;
			MaximizeBox = false;
		}

		/// <summary>
		/// Become opaque while active.
		/// </summary>
		/// <param name="e">An EventArgs instance.</param>
		protected override void OnActivated(EventArgs e)
		{
			base.OnActivated(e);
			if (Opacity != 1.0)
				Opacity = 1.0;
		}

		/// <summary>
		/// Take the layout's inactive opacity while not active.
		/// </summary>
		/// <param name="e">An EventArgs instance.</param>
		protected override void OnDeactivate(EventArgs e)
		{
			base.OnDeactivate(e);
			if (panel != null && panel.layoutInfo != null && Opacity != panel.layoutInfo.InactiveOpacity)
				Opacity = panel.layoutInfo.InactiveOpacity;
		}

		/// <summary>
		/// When the user closes the form while it holds its panel, hide it instead and tell the panel's controls.
		/// </summary>
		/// <param name="e">A FormClosingEventArgs instance.</param>
		protected override void OnFormClosing(FormClosingEventArgs e)
		{
			base.OnFormClosing(e);
			if (e.Cancel)
				return;

			if (e.CloseReason == CloseReason.UserClosing && panel != null && Controls.Contains(panel))
			{
				e.Cancel = true;
				Hide();
				// Copy the list first: a handler may remove its control from the panel.
				Control[] controls = new Control[panel.Controls.Count];
				panel.Controls.CopyTo(controls, 0);
				foreach (DockControl dockControl in controls)
					dockControl.OnClosed(new ControlClosedEventArgs(CloseAction.FloatingFormClosed));
			}
		}
	}
}
