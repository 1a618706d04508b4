/*
 * Implements a tabbed docking panel: it holds DockControl tabs, draws a caption with close and
 * autohide buttons and a bottom tab strip, and lets the user drag the panel or a single tab to
 * dock it, float it or merge it into another panel. Layout flows from the SelectedTab setter,
 * OnLayout and OnFontChanged into CalculateLayout, which sizes every tab to the content area,
 * shows only the selected one, and then computes tab rectangles either along the host edge when
 * autohidden or in the bottom strip. A mouse down on the caption or a tab creates a
 * DockingManager, mouse moves feed it the cursor, and mouse up commits it through CommitPanelTear
 * or CommitTabTear. Pop and Push move the panel between a DockHost and a FloatForm, and a non-null
 * floatForm marks the floating state. The private control collection admits only DockControl
 * children and keeps SelectedTab pointing at a child or null.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections;

namespace DockingSuite
{
    /// <summary>
    /// The children of this control are limited to DockControl tabs by the collection that
    /// CreateControlsInstance returns; the panel is kept out of the toolbox and uses
    /// DockPanelDesigner at design time.
    /// </summary>
    [ToolboxItem(false)]
    [Designer(typeof(DockPanelDesigner))]
    public class DockPanel : Control
    {
		// The sizes of the various elements related to the panel.
		internal const int	CAPTIONHEIGHT			= 20;
		/// <summary>
		/// Caps the extra length, in pixels, that the selected autohide tab gets for its title; a
		/// title measuring 180 pixels gives that tab 23 + 150 pixels.
		/// </summary>
		private const int	MAXAUTOHIDECAPTIONSIZE	= 150;

		// The gap between the close button and the autohide tab.
		internal const int	AUTOHIDETABSIZE = CAPTIONHEIGHT+2;
		internal const int	AUTOHIDETABGAP	= 12;

		// While dragging a panel external, this is the layout info that we want to restore it to.
		internal DockLayoutInfo layoutInfo;

		// These are set when we're hopping between panels.
		internal Rectangle	ResizeBounds	= Rectangle.Empty;
		/// <summary>
		/// A caption double-click on a floating panel pushes it back into LastHost at LastOffset,
		/// and does nothing while LastHost is null.
		/// </summary>
		internal int		LastOffset		= 0;
		internal DockHost	LastHost		= null;

		// Whether or not the panel is set to autohide.
		private bool	autoHide		= false;
		// The size of the close button.
		internal Rectangle CloseBounds	= Rectangle.Empty;
		// The size of the autohide button.
		internal Rectangle AutoHideBounds = Rectangle.Empty;
		// Whether the mouse is over the close button.
		internal bool CloseHover		= false;
		/// <summary>
		/// CloseHover and AutoHideHover are recomputed on each mouse move and cleared on mouse
		/// leave; OnMouseUp reads them rather than hit-testing again, so a button click counts only
		/// once a move has marked the button as hovered.
		/// </summary>
		internal bool AutoHideHover		= false;
		/// <summary>
		/// When true, the caption is drawn as active even if focus is not inside the panel.
		/// </summary>
		internal bool AreWeSelected		= false;
		/// <summary>
		/// Set by a mouse down on a caption button, cleared on every mouse up, and passed to
		/// DrawCaption to show the pressed state.
		/// </summary>
		private bool buttonPressed		= false;

		// The width and height when we are a floating panel.
		internal int	floatingWidth	= 200;
		/// <summary>
		/// Push copies the float form's client size back into these, so a later Pop or tab tear
		/// reuses the last floating size.
		/// </summary>
		internal int	floatingHeight	= 300;

		// The width and height when we are a docked panel.
		internal int	dockedWidth		= 0;
		/// <summary>
		/// Zero until set; the public setters clamp negatives to zero and ask the host to relayout,
		/// while SetDockedWidth and SetDockedHeight only store the value.
		/// </summary>
		internal int	dockedHeight	= 0;

		// The FloatForm that we became when we underwent panel tear.
		internal FloatForm floatForm	= null;

		// The string format object for our DockControl tabs.
		private StringFormat tabStringFormat= null;
		// The DockControl that is currently displayed.
		private DockControl selectedTab		= null;

		// True if we are dragging a tab around.
		internal bool draggingTab			= false;

		// An instance of the docking manager that is currently going on.
		private DockingManager dockingManager	= null;


		/// <summary>
		/// ResizeRedraw and double buffering let OnPaint redraw the whole caption and tab strip on
		/// every resize without flicker.
		/// </summary>
		public DockPanel()
		{
			this.SetStyle(ControlStyles.ResizeRedraw, true);
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.DoubleBuffer, true);

			this.Text = "Docked Panel";

			// The same format is used both to measure tab widths and to draw tab text, so measured
			// and drawn text agree: a single line, trimmed with an ellipsis, centred vertically.
			tabStringFormat = new StringFormat(StringFormatFlags.NoWrap);
			tabStringFormat.Trimming = StringTrimming.EllipsisCharacter;
			tabStringFormat.LineAlignment = StringAlignment.Center;
		}


		/// <summary>
		/// The setter rejects a tab that is not a child of this panel, but accepts null, which
		/// leaves no tab visible. In design mode the change is wrapped in change-service
		/// notifications so the designer records it. It then updates the float form title, repaints
		/// the host when autohidden, lets the tab prepare for its first showing, and relays out so
		/// that only the new tab is visible.
		/// </summary>
		[Browsable(false)]
		public DockControl SelectedTab
		{
			get
			{
				return selectedTab;
			}
			set
			{
				IComponentChangeService changeService = null;
				if (value != null && !this.Controls.Contains(value))
				{
					throw new ArgumentException("Tab does not belong to this Panel.");
				}
				if (this.DesignMode)
				{
					changeService = (IComponentChangeService) GetService(typeof(IComponentChangeService));
					changeService.OnComponentChanging(this, TypeDescriptor.GetProperties(this)["SelectedTab"]);
				}
				selectedTab = value;
				if (this.DesignMode)
				{
					changeService.OnComponentChanged(this, TypeDescriptor.GetProperties(this)["SelectedTab"], null, null);
				}
				// A floating panel's window title mirrors the selected tab, or reads "Empty Panel"
				// when none is selected.
				if (this.Parent is FloatForm)
				{
					if (SelectedTab == null)
					{
						((FloatForm)this.Parent).Text = "Empty Panel";
					}
					else
					{
						((FloatForm)this.Parent).Text = SelectedTab.Text;
					}
				}
				// Autohide tab rectangles are laid out in the host's client area, so the host is
				// repainted to show the widened selected tab.
				if (this.AutoHide && this.Parent is DockHost)
				{
					this.Parent.Invalidate();
				}
				if (value != null)
				{
					value.OnBeforeFirstShown();
				}
				CalculateLayout();
			}
		}

		/// <summary>
		/// Content starts below the 20-pixel caption, and when the tab strip is shown another 23
		/// pixels come off the bottom. For example, a 200 by 300 panel with two tabs places each
		/// tab at (0, 20, 200, 257). Every tab gets the same bounds, and only the selected one is
		/// made visible.
		/// </summary>
		internal void CalculateLayout()
		{
			Rectangle clientRectangle = this.ClientRectangle;
			clientRectangle.Y		+= CAPTIONHEIGHT;
			clientRectangle.Height  -= CAPTIONHEIGHT;
			CloseBounds		= CalculateCloseBounds(this);
			AutoHideBounds	= CalculateAutoHideBounds(this);

			// This condition must match the one in OnPaint; otherwise content would cover the
			// painted strip or leave an unpainted gap.
			if ((this.AutoHide == false && this.Controls.Count > 1) || this.DesignMode) 
			{
				clientRectangle.Height  -= 23;
			}
			foreach(DockControl dockControl in this.Controls)
			{
				dockControl.Bounds = clientRectangle;
				if (dockControl == this.SelectedTab)
				{
					dockControl.Visible = true;
				}
				else
				{
					dockControl.Visible = false;						
				}
			}
			
			CalculateTabBounds();
			this.Invalidate();
		}

		/// <summary>
		/// A temporary Graphics is used only for text measurement and is disposed afterwards. The
		/// autohide branch also needs the parent to be a DockHost because it reads Parent.Dock and
		/// Parent.ClientRectangle.
		/// </summary>
		internal void CalculateTabBounds()
		{
			// Determine if we're an autohidden panel.
			Graphics g = this.CreateGraphics();
			if (this.AutoHide == true && this.Parent is DockHost)
			{
				CalculateAutoHideTabBounds(g);				
			}
			else
			{
				CalculateNormalTabBounds(g);
			}
			g.Dispose();
		}

		/// <summary>
		/// Works in two passes. The first measures the longest title in the host font along the
		/// tab's long axis (height with the vertical format for Left and Right hosts, width
		/// otherwise) and caps it at 150. The second lays tabs end to end from offset 2, each 20 by
		/// 23, with the selected tab lengthened by that maximum. Example: on a Left host with three
		/// tabs, a longest title of 90 pixels and the second tab selected, the tabs start at y 2,
		/// 25 and 138, with heights 23, 113 and 23.
		/// </summary>
		private void CalculateAutoHideTabBounds(Graphics g)
		{
			// This function calculates the tabs for when we are autohiding.
			int offset = 2;
			int maxLength = 0;

			// We need to work out the length of the longest string to discover the size of the selected tab.
			foreach (DockControl control in this.Controls)
			{
				SizeF sizeF;
				int length;
				if (this.Parent.Dock == DockStyle.Right || this.Parent.Dock == DockStyle.Left)
				{
					sizeF = g.MeasureString(control.Text, this.Parent.Font, new SizeF(999, 999), SharedDrawing.verticalTabStringFormat);
					length = (int) Math.Ceiling(sizeF.Height);
				}
				else
				{
					sizeF = g.MeasureString(control.Text, this.Parent.Font, new SizeF(999, 999), SharedDrawing.horizontalTabStringFormat);
					length = (int) Math.Ceiling(sizeF.Width);
				}
				if (length > maxLength)
				{
					maxLength = length;
				}						
			}
			if (maxLength > MAXAUTOHIDECAPTIONSIZE)
			{
				maxLength = MAXAUTOHIDECAPTIONSIZE;
			}
			// Now that we know how much extra horizontal space we want to give the selected tab, lets
			// calculate where each caption goes.
			foreach (DockControl control in this.Controls)
			{
				Rectangle currentControlTabBounds;
				// Left and Right hosts stack tabs vertically; Top, Bottom and any other dock style
				// lay them out horizontally.
				if (this.Parent.Dock == DockStyle.Right || this.Parent.Dock == DockStyle.Left)
				{
					currentControlTabBounds = new Rectangle(0, offset, CAPTIONHEIGHT, 23);
					if (control == this.SelectedTab)
					{
						currentControlTabBounds.Height	+= maxLength;
					}
				}
				else
				{
					currentControlTabBounds = new Rectangle(offset, 0, 23, CAPTIONHEIGHT);
					if (control == this.SelectedTab)
					{
						currentControlTabBounds.Width	+= maxLength;
					}
				}
				// Right and Bottom hosts push the 20-pixel-deep tabs to the far edge: x becomes
				// width - 22 + 2, so a tab's right side lands exactly on the host's right edge.
				// Top and Left shift tabs 1 pixel outward, and other dock styles leave them
				// unshifted.
				if (this.Parent.Dock == DockStyle.Right)
				{
					currentControlTabBounds.Offset(this.Parent.ClientRectangle.Width - AUTOHIDETABSIZE + 2, 0);
				}
				else if (this.Parent.Dock == DockStyle.Bottom)
				{
					currentControlTabBounds.Offset(0, this.Parent.ClientRectangle.Height - AUTOHIDETABSIZE + 2);
				}
				else if (this.Parent.Dock == DockStyle.Top)
				{
					currentControlTabBounds.Offset(0, -1);
				}
				else if (this.Parent.Dock == DockStyle.Left)
				{
					currentControlTabBounds.Offset(-1, 0);
				}
				control.TabBounds = currentControlTabBounds;

				// Advances along the stacking axis by this tab's length, so the selected tab's
				// extra length pushes the later tabs along.
				if (this.Parent.Dock == DockStyle.Right || this.Parent.Dock == DockStyle.Left)
				{
					offset += currentControlTabBounds.Height;
				}
				else
				{
					offset += currentControlTabBounds.Width;
				}
			}
		}

		/// <summary>
		/// The first pass estimates the natural width of all tabs together (text, image plus 2, 6
		/// of padding and a 2-pixel gap each) to detect overflow. The second pass places tabs left
		/// to right from x 3, each 6 + image + 3 + text wide and 2 pixels apart. On overflow, a tab
		/// wider than an equal share is clamped. Example: a 200-wide panel with four tabs totalling
		/// 260 clamps any tab wider than 191/4 - 2 = 45 to 194/4 - 2 = 46.
		/// </summary>
		private void CalculateNormalTabBounds(Graphics g)
		{
			int offset = 0;
			Rectangle tabBounds;

			foreach (DockControl control in this.Controls)
			{
				offset += (int) Math.Ceiling(g.MeasureString(control.Text, this.Font, 999, tabStringFormat).Width);
				if (control.TabImage != null)
				{
					offset += control.TabImage.Width + 2;
				}
				offset += 6;
				offset += 2;
			}
			int left = 3;
			for (int i=0; i<this.Controls.Count; i++)
			{
				DockControl current = (DockControl) this.Controls[i];
				// Tabs sit in the bottom 21-pixel strip that OnPaint fills, and share the 20-pixel
				// caption height.
				tabBounds = new Rectangle(left, this.ClientRectangle.Height - 21, 6, CAPTIONHEIGHT);
				if (current.TabImage != null)
				{
					tabBounds.Width += current.TabImage.Width + 3;
				}
				tabBounds.Width += (int) Math.Ceiling(g.MeasureString(current.Text, this.Font, 999, tabStringFormat).Width);
				// If the total of all tabs is bigger than can fit on this panel, then shrink the tabs as needed.
				if (offset > this.ClientRectangle.Width)
				{
					if (tabBounds.Width > ((this.ClientRectangle.Width - 9) / this.Controls.Count - 2))
					{
						tabBounds.Width = ((this.ClientRectangle.Width - 6) / this.Controls.Count - 2);
					}
				}
				current.TabBounds = tabBounds;

				left += tabBounds.Width + 2;
			}
		}

		/// <summary>
		/// Every layout pass, including the ones that ResumeLayout triggers after tabs move in or
		/// out, recomputes child bounds and tab rectangles.
		/// </summary>
		protected override void OnLayout(LayoutEventArgs levent)
		{
			CalculateLayout();
		}
		
		/// <summary>
		/// The setter stores the flag first. Inside a DockHost, turning autohide off clears the
		/// host's VisiblePanel if it was this panel, and the host then spreads its layout. Outside
		/// a host only the flag changes.
		/// </summary>
		[Browsable(false)]
  
		public bool AutoHide
		{
			get
			{
				return autoHide;
			}
			set
			{
				autoHide = value;
				if (this.Parent is DockHost)
				{
					DockHost host = (DockHost) this.Parent;
					if (value == false)
					{
						if (host.VisiblePanel == this)
						{
							host.VisiblePanel = null;
						}
					}
					host.SpreadLayout();
				}
			}
		}

		/// <summary>
		/// Stores the width without asking any host to relayout; CommitTabTear uses this on a new
		/// panel that has no parent yet.
		/// </summary>
		internal void SetDockedWidth(int value)
		{
			dockedWidth = value;
		}

		internal void SetDockedHeight(int value)
		{
			dockedHeight = value;
		}

		/// <summary>
		/// Negative values become 0, and a hosting DockHost recalculates its layout so the new size
		/// takes effect at once.
		/// </summary>
		[Category("Docking"), Browsable(true)]
		public int DockedWidth
		{
			get
			{
				return dockedWidth;
			}
			set
			{
				if (value < 0)
				{
					value = 0;
				}
				dockedWidth = value;
				if (this.Parent is DockHost)
				{
					((DockHost) this.Parent).CalculateLayout();
				}
			}
		}

		[Category("Docking"), Browsable(true)]
		public int DockedHeight
		{
			get
			{
				return dockedHeight;
			}
			set
			{
				if (value < 0)
				{
					value = 0;
				}
				dockedHeight = value;
				if (this.Parent is DockHost)
				{
					((DockHost) this.Parent).CalculateLayout();
				}
			}
		}

		/// <summary>
		/// Values below 1 throw. If the panel is floating, its form's client area is resized
		/// immediately.
		/// </summary>
		[Description("The Width, in pixels, of the panel when it is undocked (floating).")]
		[Category("Docking")]
		[DefaultValue(200)]
		public int FloatingWidth
		{
			get
			{
				return floatingWidth;
			}
			set
			{
				if (value < 1)
				{
					throw new ArgumentException("Value must be at least 1.");
				}
				floatingWidth = value;
				if (floatForm != null)
				{
					floatForm.ClientSize = new Size(floatingWidth, floatingHeight);
				}
			}
		}

		[Description("The Height, in pixels, of the panel when it is undocked (floating).")]
		[DefaultValue(300)]
		[Category("Docking")]
		public int FloatingHeight
		{
			get
			{
				return floatingHeight;
			}
			set
			{
				if (value < 1)
				{
					throw new ArgumentException("Value must be at least 1.");
				}
				floatingHeight = value;
				if (floatForm != null)
				{
					floatForm.ClientSize = new Size(floatingWidth, floatingHeight);
				}
			}
		}

		/// <summary>
		/// Moves a docked panel from its DockHost into a new FloatForm sized by FloatingWidth and
		/// FloatingHeight. It throws if the panel is already floating. It needs the parent to be a
		/// DockHost, because the layout info used for the floating list and owner form comes from
		/// that host. The panel is registered in FloatingPanels and removed from the host before
		/// the form is built around it.
		/// </summary>
		public void Pop()
		{
			// We are being explicitly told to become a floatform.
			Font oldFont				= this.Font;
			DockLayoutInfo currentLayout= null;

			if (this.floatForm != null)
			{
				throw new InvalidOperationException("Panel is not docked.");
			}
			if (this.Parent is DockHost)
			{
				currentLayout = ((DockHost) this.Parent).LayoutInfo; 
			}
			//we have to add this panel to the FloatingPanels collection to handle it's position on screen like all panels.
			currentLayout.FloatingPanels.Add(this);

			this.Parent.Focus();
			this.Parent.Controls.Remove(this);

			//the following order is logically wrong, but fixes the "no active deactivation" on math panels.
			floatForm = CreateFloatingForm(currentLayout.OwnerForm, currentLayout, this, oldFont, floatingWidth, floatingHeight);
		}

		/// <summary>
		/// Produces a 19 by 15 box at the right end of the caption. For a 200-wide panel: X = 180,
		/// Width = 19, Y = 0 + (10 - 7) + 1 = 4, Height = 15.
		/// </summary>
		internal static Rectangle CalculateCloseBounds(DockPanel panel)
		{
			Rectangle returnValue = panel.ClientRectangle;
			returnValue.X		= returnValue.Right - CAPTIONHEIGHT;

			returnValue.Width	= CAPTIONHEIGHT - 1;
			returnValue.Y		= (returnValue.Y + (CAPTIONHEIGHT / 2 - 15 / 2))+1;
			returnValue.Height	= 15;

			return returnValue;
		}

		/// <summary>
		/// Uses the close box moved one caption height to the left; on a 200-wide panel it starts
		/// at X 160.
		/// </summary>
		internal static Rectangle CalculateAutoHideBounds(DockPanel panel)
		{
			Rectangle returnValue = DockPanel.CalculateCloseBounds(panel);
			returnValue.X		-= CAPTIONHEIGHT;
			return returnValue;
		}

		/// <summary>
		/// Builds the FloatForm around a panel that currently has no parent. The title comes from
		/// the selected tab, the form gets its own copy of the font, and the owner form, when
		/// given, owns it. The panel fills the client area and opacity starts at the layout's
		/// inactive value. The caller stores the returned form in the panel's floatForm and keeps
		/// FloatingPanels in step.
		/// </summary>
		internal static FloatForm CreateFloatingForm(Form ownerForm, DockLayoutInfo layoutInfo, DockPanel panel, Font font, int width, int height)
		{
			// We do a lot of weird message passing fire and forget type stuff here.

			// Create and set up the floating form.
			FloatForm returnValue = new FloatForm(panel);
			if (panel.SelectedTab != null)
			{
				returnValue.Text = panel.SelectedTab.Text;
			}
			else
			{
				returnValue.Text = "Empty Panel";
			}
			// A new Font object is built from name, size and style, so the form does not hold the
			// caller's instance.
			returnValue.Font = new Font(font.Name, font.Size, font.Style);
			returnValue.ClientSize						= new Size(panel.FloatingWidth, panel.FloatingHeight);

			// Add the FloatForm as an owner window so it will always show up over the main application.
			if (ownerForm != null)
			{
				ownerForm.AddOwnedForm(returnValue);
			}

			// Centres the form horizontally on the cursor and puts the cursor mid-caption; with
			// the cursor at (500, 400) and width 200, the form's left edge is at 400.
			returnValue.Location	= new Point(Cursor.Position.X - width / 2, 
				Cursor.Position.Y - (SystemInformation.ToolWindowCaptionHeight / 2));
			returnValue.Opacity		= layoutInfo.InactiveOpacity;
			returnValue.Controls.Add(panel);
			panel.Dock				= DockStyle.Fill;

			// Final toss to DockPanel.
			returnValue.Show();
			// We show, then set the size. The reason we don't set the size first is it would
			// then recalculate within the DockingManager since we're already a floating panel.
			returnValue.Size = new Size(width, height);

			return returnValue;
		}




		/// <summary>
		/// The inverse of Pop: it throws unless the panel is floating, and clamps offset to
		/// 0..host.Controls.Count; for example, 5 on a host with two panels becomes 2, which
		/// appends. The float form's client size is saved as the floating size. layoutInfo must
		/// already be set, by SetLayoutInfo, OnParentChanged or CommitTabTear.
		/// </summary>
		public void Push(DockHost host, int offset)
		{
			if (floatForm == null)
			{
				throw new InvalidOperationException("Panel is not undocked.");
			}
			if (offset < 0)
			{
				offset = 0;
			}
			if (offset > host.Controls.Count)
			{
				offset = host.Controls.Count;
			}

			floatingWidth	= floatForm.ClientSize.Width;
			floatingHeight	= floatForm.ClientSize.Height;

			layoutInfo.FloatingPanels.Remove(this);
			// The panel leaves the form before Close, because closing a form shown with Show
			// disposes it and the controls it still contains.
			floatForm.Controls.Remove(this);

			// Clears the Fill docking that CreateFloatingForm applied, so the host can position
			// the panel itself.
			this.Dock		= DockStyle.None;
			floatForm.Close();
			floatForm		= null;

			// Layout is suspended while PrepareForPanel runs and the panel is inserted at its
			// index; ResumeLayout(true) then lays everything out once.
			host.SuspendLayout();
			host.PrepareForPanel(this);
			host.Controls.Add(this);
			host.Controls.SetChildIndex(this, offset);
			host.ResumeLayout(true);
		}

		#region Overridden stuff

		/// <summary>
		/// These overrides only add Browsable(false) to hide inherited properties from the property
		/// grid; get and set pass straight to the base control.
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

		[Browsable(false)]
		public override DockStyle Dock
		{
			get
			{
				return base.Dock;
			}
			set
			{
				base.Dock = value;
			}
		}
		[Browsable(false)]
		public override AnchorStyles Anchor
		{
			get
			{
				return base.Anchor;
			}
			set
			{
				base.Anchor = value;
			}
		}

		#endregion Overridden stuff

		#region Drawing Bits


		/// <summary>
		/// Draws the caption through SharedDrawing, pressed while a caption button is held and
		/// active while focus is inside or AreWeSelected is set. Under the same condition
		/// CalculateLayout uses, it fills the bottom 21-pixel strip, draws a shadow line on its
		/// top, and then draws each tab's outline, image and text.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			// Actual captions are drawn by the parent DockHost, but only if it's a floating form.
			base.OnPaint(e);

			Rectangle rectangle = Rectangle.Empty;
			Brush brush	= null;
			UIColours colours = SharedDrawing.ColoursOf(this);

			SharedDrawing.DrawCaption(e.Graphics, this, buttonPressed, this.ContainsFocus || AreWeSelected,
				this.Parent is DockHost);

			if ((this.AutoHide == false && this.Controls.Count > 1) || this.DesignMode) 
			{
				rectangle = new Rectangle(0, this.ClientRectangle.Height - 21, this.ClientRectangle.Width, 21);
				// A custom strip colour from the colour scheme wins; otherwise a light tint of the
				// system control colour is used.
				if (colours.UseCustomTabStripBackColor)
					brush = new SolidBrush(colours.TabStripBackColor);
				else
					brush = new SolidBrush(GetTabColour());
				e.Graphics.FillRectangle(brush, rectangle);
				brush.Dispose();
		
				Pen shadowPen	= new Pen(colours.TabShadowColor);
				Pen highlightPen= new Pen(colours.TabHighlightColor);
		
				e.Graphics.DrawLine(shadowPen, rectangle.Left, rectangle.Top, rectangle.Right, rectangle.Top);
		
				foreach (DockControl dockControl in this.Controls)
				{
					rectangle = dockControl.TabBounds;
					// If we're in design mode, just draw a highlighted tab.
					if (this.DesignMode && dockControl.AreWeSelected)
					{
						e.Graphics.FillRectangle(SystemBrushes.Highlight, rectangle);
						e.Graphics.DrawLine(highlightPen, rectangle.Left, rectangle.Top, rectangle.Left, rectangle.Bottom - 1);
						e.Graphics.DrawLine(shadowPen, rectangle.Left, rectangle.Bottom - 1, rectangle.Right, rectangle.Bottom - 1);
						e.Graphics.DrawLine(shadowPen, rectangle.Right, rectangle.Top, rectangle.Right, rectangle.Bottom - 1);
					}
					// If it's the selected tab, join us to the captions.
					else if (this.selectedTab == dockControl)
					{
						Brush tabBrush = new SolidBrush(colours.TabBackColor);
						e.Graphics.FillRectangle(tabBrush, rectangle);
						tabBrush.Dispose();
		
						e.Graphics.DrawLine(highlightPen, rectangle.Left, rectangle.Top, rectangle.Left, rectangle.Bottom - 1);
						e.Graphics.DrawLine(shadowPen, rectangle.Left, rectangle.Bottom - 1, rectangle.Right, rectangle.Bottom - 1);
						e.Graphics.DrawLine(shadowPen, rectangle.Right, rectangle.Top, rectangle.Right, rectangle.Bottom - 1);
					}
					// Otherwise it's just a flat tab like all our other unselected tabs.
					else if (this.Controls.IndexOf(this.selectedTab) != (this.Controls.IndexOf(dockControl) + 1))
					{
						e.Graphics.DrawLine(SystemPens.ControlDark, rectangle.Right, rectangle.Top + 3, rectangle.Right, rectangle.Bottom - 3);
					}
					// The text area is inset 3 pixels on each side, and a tab image, when present,
					// is drawn first with the text moved past it.
					rectangle.Inflate(-3, 0);
					if (dockControl.TabImage != null)
					{
						e.Graphics.DrawImage(dockControl.TabImage, rectangle.X + 2, rectangle.Y + 1);
						rectangle.X		+= dockControl.TabImage.Width + 3;
						rectangle.Width	-= dockControl.TabImage.Width + 3;
					}
					if (this.DesignMode && dockControl.AreWeSelected)
					{
						e.Graphics.DrawString(dockControl.Text, this.Font, SystemBrushes.HighlightText, rectangle, tabStringFormat);
					}
					else if (this.selectedTab == dockControl)
					{
						Brush textBrush		= new SolidBrush(colours.ActiveTabText);
						e.Graphics.DrawString(dockControl.Text, this.Font, textBrush, rectangle, tabStringFormat);
						textBrush.Dispose();
					}
					else
					{
						Brush textBrush		= new SolidBrush(colours.InactiveTabText);
						e.Graphics.DrawString(dockControl.Text, this.Font, textBrush, rectangle, tabStringFormat);
						textBrush.Dispose();
					}
				}
				
				shadowPen.Dispose();
				highlightPen.Dispose();
			}
		}

		/// <summary>
		/// Keeps the hue and saturation of SystemColors.Control and fixes L at 100 before
		/// converting back to RGB.
		/// </summary>
		internal static Color GetTabColour()
		{
			ColorUtil.HSL hsl = new ColorUtil.HSL();
			hsl.H = SystemColors.Control.GetHue();
			hsl.S = SystemColors.Control.GetSaturation();
			hsl.L = 100;
			return ColorUtil.HSL_to_RGB(hsl);
		}

		#endregion

		/// <summary>
		/// The caption is drawn active while focus is inside, so entering or leaving repaints only
		/// the caption strip.
		/// </summary>
		protected override void OnEnter(EventArgs e)
		{
			base.OnEnter(e);
			this.InvalidateCaption();
		}

		protected override void OnLeave(EventArgs e)
		{
			base.OnLeave(e);
			this.InvalidateCaption();
		}

		protected override ControlCollection CreateControlsInstance()
		{
			return new DockPanelControlCollection(this);
		}

		/// <summary>
		/// Returns the first tab whose TabBounds contains the point, in this panel's client
		/// coordinates, or null.
		/// </summary>
		private DockControl GetControlAt(int x, int y)
		{
			foreach (DockControl control in this.Controls)
			{
				Rectangle bounds = control.TabBounds;
				if (bounds.Contains(x, y))
				{
					return control;
				}
			}
			return null;
		}



		internal void SetLayoutInfo(DockLayoutInfo layoutInfo)
		{
			this.layoutInfo = layoutInfo;
		}

		/// <summary>
		/// Repaints only the top 20 pixels, so hover and focus changes do not redraw the tab strip.
		/// </summary>
		internal void InvalidateCaption()
		{
			this.Invalidate(new Rectangle(0, 0, this.ClientRectangle.Width, CAPTIONHEIGHT));
		}

		/// <summary>
		/// Checks in priority order. The close button, or the autohide button when docked, only
		/// marks a button as pressed. A caption press, when not autohidden, starts a DockingManager
		/// for dragging the whole panel. A press on a tab starts a tab drag and selects that tab. A
		/// manager left over from an earlier drag is committed before it is replaced.
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			this.Focus();

			if (this.CloseBounds.Contains(e.X, e.Y) || (this.floatForm == null && this.AutoHideBounds.Contains(e.X, e.Y)))
			{
				buttonPressed = true;
				this.InvalidateCaption();
				return; // Don't check for any of the other stuff. Caption is a special case.
			}
			// Is the user trying to drag us around by our caption bar?
			
			Rectangle captionBounds = new Rectangle(0, 0, this.ClientRectangle.Width, CAPTIONHEIGHT);
			if (captionBounds.Contains(e.X, e.Y) && !this.AutoHide)
			{
				this.Focus();
				if (dockingManager != null)
				{
					dockingManager.Commit();
				}
				
				// Parent as DockHost yields null while floating, so the manager then starts
				// without a source host.
				dockingManager = new DockingManager(this.Parent as DockHost, this, this.layoutInfo, floatingWidth, floatingHeight);
			}
			else
			{
				// Are we trying to select a tab?
				DockControl tab = GetControlAt(e.X, e.Y);
				if (tab != null)
				{
					draggingTab = true;

					// In design mode a tab click only selects the tab in the designer; no
					// DockingManager is created, so the drag can only reorder tabs.
					if (this.DesignMode)
					{
						ISelectionService selection	= (ISelectionService) GetService(typeof(ISelectionService));
						selection.SetSelectedComponents(new Object[] {tab});
					}
					else
					{
						if (dockingManager != null)
						{
							dockingManager.Commit();
						}
						dockingManager = new DockingManager(null, this, this.layoutInfo, this.floatingWidth, this.floatingHeight);
					}

					if (this.SelectedTab != tab)
					{
						this.SelectedTab = tab;
					}
				}
			}
		}

		/// <summary>
		/// Tab widths are measured in this font, so a font change needs new tab rectangles.
		/// </summary>
		protected override void OnFontChanged(EventArgs e)
		{
			base.OnFontChanged (e);
			this.CalculateLayout();
		}

		/// <summary>
		/// The host arranges its panels by their positions, so a move makes it recalculate.
		/// </summary>
		protected override void OnLocationChanged(EventArgs e)
		{
			base.OnLocationChanged (e);
			if (this.Parent is DockHost)
			{
				((DockHost) this.Parent).CalculateLayout();
			}
		}

		/// <summary>
		/// With the left button down, a tab drag goes through TestTear and then falls through to
		/// the hover check. A panel drag forwards the cursor's screen position to the manager and
		/// returns early, dropping a manager the user cancelled. Hover flags change the caption
		/// only when either flag actually flips, so ordinary mouse moves do not repaint.
		/// </summary>
		internal void DoMouseMove(MouseEventArgs e)
		{
			bool closeHover		= false;
			bool hideHover		= false;

			if ((e.Button & MouseButtons.Left) == MouseButtons.Left)
			{
				if (this.draggingTab)
				{
					TestTear(new Point(e.X, e.Y));
				}
				else if (dockingManager != null)
				{
					if (dockingManager.Cancelled == true)
					{
						dockingManager = null;
						return;
					}
					dockingManager.MouseMove(Cursor.Position);
					return;
				}
			}
		
			if (this.CloseBounds.Contains(e.X, e.Y))
			{
				closeHover = true;
			}
			if (this.AutoHideBounds.Contains(e.X, e.Y))
			{
				hideHover = true;
			}

			if (this.CloseHover != closeHover || this.AutoHideHover != hideHover)
			{
				this.CloseHover = closeHover;
				this.AutoHideHover = hideHover;
				this.InvalidateCaption();
			}
		}




		/// <summary>
		/// Handles one move of a tab drag. While the pointer is in the bottom 21-pixel strip, the
		/// manager's drag outline is erased. Over another tab's drop zone, the selected tab moves
		/// to that index at once and the method stops. Anywhere else in the strip, or in design
		/// mode, nothing more happens. Once the pointer leaves the strip, the manager tracks it as
		/// a tear.
		/// </summary>
		private void TestTear(Point mousePosition)
		{
			int index;
			Rectangle rectangle			= this.ClientRectangle;
			rectangle.Y					= rectangle.Bottom - 21;
			rectangle.Height			= 21;

			if (rectangle.Contains(mousePosition))
			{
				if (dockingManager != null)
				{
					dockingManager.EraseLastRectangle();
				}
			}

			// If the tab is being dropped internally to the control or within it's parent host.
			index = GetPotentialInternalTabPosition(mousePosition);
			if(index != -1)
			{
				if (index != this.Controls.IndexOf(this.SelectedTab))
				{
					// In design mode the reorder runs inside one designer transaction with change
					// notifications for Controls and SelectedTab, so the designer saves the new
					// order and undoes it as one step.
					if (this.DesignMode)
					{
						IDesignerHost host = (IDesignerHost) this.GetService(typeof(IDesignerHost));
						IComponentChangeService changeService = (IComponentChangeService) this.GetService(typeof(IComponentChangeService));
						DesignerTransaction transaction = host.CreateTransaction("Change Tab Order");
						changeService.OnComponentChanging(this, TypeDescriptor.GetProperties(this)["Controls"]);
						this.Controls.SetChildIndex(this.SelectedTab, index);
						changeService.OnComponentChanged(this, TypeDescriptor.GetProperties(this)["Controls"], null, null);
						changeService.OnComponentChanging(this, TypeDescriptor.GetProperties(this)["SelectedTab"]);
						changeService.OnComponentChanged(this, TypeDescriptor.GetProperties(this)["SelectedTab"], null, null);
						transaction.Commit();
					}
					else
					{
						this.Controls.SetChildIndex(this.SelectedTab, index);
					}
					this.CalculateLayout();
				}
				return;
			}

			// Check to see if the tab is being dragged outside of the tab strip but still within the panel bounds.
			if(this.DesignMode || rectangle.Contains(mousePosition))
			{
				return;
			}

			if (dockingManager != null)
			{
				if (dockingManager.Cancelled == true)
				{
					dockingManager = null;
					return;
				}
				dockingManager.MouseMove(Cursor.Position);
			}
		}
		

		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove (e);
			this.DoMouseMove(e);
		}

		/// <summary>
		/// Takes a screen point and returns where a tab dropped onto this panel from elsewhere
		/// would be inserted, or -1 outside the strip. It returns the first tab whose midpoint lies
		/// right of the pointer, otherwise Count. With tabs at x 3 (width 50) and x 55 (width 50),
		/// pointer x 20 gives 0, x 60 gives 1 and x 150 gives 2.
		/// </summary>
		internal int GetPotentialExternalTabPosition(Point mousePosition)
		{
			mousePosition = PointToClient(mousePosition);

			Rectangle bounds	= this.ClientRectangle;
			bounds.Y			= bounds.Bottom - 21;
			bounds.Height		= 21;
			// If we're in a host, we can also drop in the extra space.
			if (this.Parent is DockHost)
			{
				// When docked on the right or left, the strip's hit area grows 4 pixels toward the
				// host's inner side.
				if (this.Parent.Dock == DockStyle.Right)
				{
					bounds.X		-= 4;
					bounds.Width	+= 4;
				}
				else if (this.Parent.Dock == DockStyle.Left)
				{
					bounds.Width	+= 4;
				}
			}
			if (!bounds.Contains(mousePosition))
			{
				return -1;
			}

			for (int i = 0; i < this.Controls.Count; i++)
			{
				DockControl control = ((DockControl) this.Controls[i]);
				bounds = control.TabBounds;
				// The first tab's zone is stretched back to x 0, so the 3-pixel margin before it
				// still counts as inserting at 0.
				if (i == 0)
				{
					bounds.Width	+= bounds.X;
					bounds.X		= 0;
				}
				if (mousePosition.X < (bounds.Left + bounds.Width / 2))
				{
					return i;
				}
			}
			return this.Controls.Count;
		}

		/// <summary>
		/// Gives every tab except the selected one a drop zone in client coordinates. A tab left of
		/// the selected one covers its own left half plus the previous tab's right half; a tab to
		/// its right covers its right half, and the last tab's zone runs to the panel's edge. With
		/// A (x 3, width 50), B (x 55, width 50) and C selected, A's zone is x 3 to 28 and B's is x
		/// 30 to 80, so pointer x 40 returns 1. The selected tab has no zone, so hovering over it
		/// changes nothing.
		/// </summary>
		private int GetPotentialInternalTabPosition(Point mousePosition) 
		{
			for (int i = 0; i < this.Controls.Count; i++)
			{
				if (this.Controls[i] != this.SelectedTab) 
				{
					Rectangle bounds = ((DockControl) this.Controls[i]).TabBounds;
					if (i < this.Controls.IndexOf(this.SelectedTab)) 
					{
						bounds.Width = bounds.Width / 2;
						if (i > 0)
						{
							Rectangle previous = ((DockControl) this.Controls[i - 1]).TabBounds;
							bounds.X	-= previous.Width / 2;
							bounds.Width+= previous.Width / 2;
						}
					} 
					else 
					{
						bounds.X += bounds.Width / 2;
						if (i < (this.Controls.Count - 1)) 
						{
							bounds.Width = bounds.Width / 2;
						} 
						else 
						{
							bounds.Width = this.ClientRectangle.Width - bounds.X;
						}
					}
					if (bounds.Contains(mousePosition)) 
					{
						return i;
					}
				}
			}
			return -1;
		}

		/// <summary>
		/// With a manager active, a tab drag released inside the strip only commits the manager,
		/// since TestTear already reordered the tabs, while a release outside tears the tab off. A
		/// caption drag commits and then moves the panel. Without a manager, the hover flags decide
		/// between the close and autohide buttons.
		/// </summary>
		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp (e);

			buttonPressed = false;
			// Allow external panel drops to work.
			if (dockingManager != null)
			{
				if (draggingTab)
				{
					Rectangle rectangle = ClientRectangle;
					rectangle.Y = rectangle.Bottom - 21;
					rectangle.Height = 21;
					if (rectangle.Contains(new Point(e.X, e.Y)))
					{
						dockingManager.Commit();
					}
					else
					{
						CommitTabTear();
					}
					draggingTab = false;
				}
				else
				{
					dockingManager.Commit();
					this.CommitPanelTear();
				}
				dockingManager = null;
			}
			else
			{
				if (this.CloseHover)
				{
					if (this.Parent is DockHost)
					{
							
						// Autohide is turned off first, so the host clears VisiblePanel before the
						// panel leaves it; each tab is then told it was removed from the host.
						if (this.AutoHide)
						{
							this.AutoHide = false;
						}
						this.Parent.Controls.Remove(this);
						foreach (DockControl dockControl in this.Controls)
						{
							dockControl.OnClosed(new ControlClosedEventArgs(CloseAction.RemovedFromHost));
						}
					}
					else if (this.floatForm != null)
					{
						// A floating panel's form is only hidden, so the panel and its tabs still
						// exist; each tab is told the floating form closed.
						this.floatForm.Hide();
						foreach (DockControl dockControl in this.Controls)
						{
							dockControl.OnClosed(new ControlClosedEventArgs(CloseAction.FloatingFormClosed));
						}
					}
					return;
				}
				if (this.AutoHideHover)
				{
					if (this.Parent is DockHost)
					{
						if (this.AutoHide)
						{
							this.AutoHide	= false;
						}
						else
						{
							// Sets the field directly instead of the property, skipping the host's
							// SpreadLayout; the host instead shows this panel as its visible
							// autohide panel.
							autoHide		= true;
							((DockHost) this.Parent).VisiblePanel = this;
						}
						this.CalculateLayout();
					}
					return;
				}
			}
		}

		/// <summary>
		/// Finishes a caption drag by reading the manager's target; a null or cancelled target
		/// leaves everything as it was. A target host that is the current parent only reorders the
		/// panel to the target offset; another host takes the panel after it leaves its parent and
		/// its float form closes. A target panel absorbs every tab and reselects this panel's
		/// selected tab, leaving this panel empty and without a parent. Otherwise a floating panel
		/// moves its form to the target bounds and a docked panel pops out.
		/// </summary>
		private void CommitPanelTear()
		{
			dockingManager.Commit();
			if (dockingManager.Target == null)
			{
				return;
			}

			if (dockingManager.Cancelled == true)
			{
				return;
			}

			if (dockingManager.Target.Host != null)
			{
				if (dockingManager.Target.Host == this.Parent)
				{
					dockingManager.Target.Host.Controls.SetChildIndex(this, dockingManager.Target.Offset);
				}
				else
				{
					// As in Push, the panel leaves its parent before the float form closes, so
					// closing does not dispose it.
					this.Parent.Controls.Remove(this);
					if (floatForm != null)
					{
						floatForm.Close();
						layoutInfo.FloatingPanels.Remove(this);
						floatForm = null;
					}

					dockingManager.Target.Host.SuspendLayout();
					dockingManager.Target.Host.PrepareForPanel(this);
					dockingManager.Target.Host.Controls.Add(this);
					dockingManager.Target.Host.Controls.SetChildIndex(this, dockingManager.Target.Offset);
					dockingManager.Target.Host.ResumeLayout();
				}
			}
			else if (dockingManager.Target.Panel != null)
			{
				this.Parent.Controls.Remove(this);
				if (floatForm != null)
				{
					floatForm.Close();
					layoutInfo.FloatingPanels.Remove(this);
					floatForm = null;
				}

				DockControl selectedTabInSelf = this.SelectedTab;
				dockingManager.Target.Panel.SuspendLayout();
				// Tabs are moved from the last index down, so removing one never shifts the
				// indexes still to be visited.
				for (int i = this.Controls.Count - 1; i >= 0; i--)
				{
					DockControl tab = (DockControl) this.Controls[i];
					this.Controls.Remove(tab);
					dockingManager.Target.Panel.Controls.Add(tab);
				}
				dockingManager.Target.Panel.SelectedTab = selectedTabInSelf;
				dockingManager.Target.Panel.ResumeLayout();
			}
			else
			{
				if (floatForm != null)
				{
					floatForm.Bounds = dockingManager.Target.Bounds;
				}
				else
				{
					this.Pop();
				}
			}
		}

		/// <summary>
		/// Finishes dragging the selected tab out of the strip; a null or cancelled target changes
		/// nothing. The tab is removed, and the collection then selects the first remaining tab or
		/// none. A drop onto another panel adds the tab there and selects it. Any other drop wraps
		/// the tab in a new DockPanel that copies this panel's sizes and layout info, then inserts
		/// it into the target host at its offset or floats it. This panel keeps its remaining tabs
		/// even when none are left.
		/// </summary>
		private void CommitTabTear()
		{
			DockPanel newPanel		= null;
			DockControl dockControl = null;
			dockingManager.Commit();

			if (dockingManager.Target == null)
			{
				return;
			}

			if (dockingManager.Cancelled == true)
			{
				return;
			}

			dockControl = this.SelectedTab;
			this.Focus();//we have to set the focus here to force switching activation. With out this the form where we push the panel ingores any and all activation calls.
			this.Controls.Remove(dockControl);

			// If the user dropped it into the side of the control then we need to make a brand new
			// floating panel just to house it in.
			if (dockingManager.Target.Panel == null)
			{
				newPanel = new DockPanel();
				newPanel.FloatingWidth	= this.floatingWidth;
				newPanel.FloatingHeight	= this.floatingHeight;
				newPanel.Controls.Add(dockControl);
				// The store-only setters are used because the new panel has no parent whose layout
				// would need recalculating.
				newPanel.SetDockedWidth(dockedWidth);
				newPanel.SetDockedHeight(dockedHeight);
				newPanel.layoutInfo		= this.layoutInfo;
			}

			// If the target is nothing, we want to create a floating form.
			if (  (dockingManager.Target.Host == null)	// User dropped nowhere so we become floating.
				&& (dockingManager.Target.Panel == null
					)  
				) 
			{
				FloatForm newForm = CreateFloatingForm(layoutInfo.OwnerForm, layoutInfo, newPanel, this.Font, floatingWidth, floatingHeight);
				newPanel.floatForm = newForm;
				if (layoutInfo != null)
					layoutInfo.FloatingPanels.Add(newPanel);
			}
			else
			{
				if (dockingManager.Target.Panel == null)
				{
					dockingManager.Target.Host.SuspendLayout();
					dockingManager.Target.Host.PrepareForPanel(newPanel);
					dockingManager.Target.Host.Controls.Add(newPanel);
					dockingManager.Target.Host.Controls.SetChildIndex(newPanel, dockingManager.Target.Offset);
					dockingManager.Target.Host.ResumeLayout();
				}
				else
				{
					dockingManager.Target.Panel.Controls.Add(dockControl);
					dockingManager.Target.Panel.SelectedTab = dockControl;
				}
			}
		}

		/// <summary>
		/// When placed in a DockHost, the panel adopts the host's layout info if it has none, and
		/// registers each of its tabs in the host's layout controls, skipping tabs already listed.
		/// Nothing is unregistered when the panel leaves a host.
		/// </summary>
		protected override void OnParentChanged(EventArgs e)
		{	
			base.OnParentChanged(e);
			if (this.Parent is DockHost)
			{
				DockHost host = (DockHost) this.Parent;
				if (this.layoutInfo == null)
				{
					this.layoutInfo = host.LayoutInfo;
				}
				foreach (DockControl control in this.Controls)
				{
					if (!host.LayoutInfo.Controls.Contains(control))
					{
						host.LayoutInfo.Controls.Add(control);
					}
				}
			}
		}

		protected override void OnMouseLeave(EventArgs e)
		{
			base.OnMouseLeave (e);						
			
			// Clearing both flags keeps the buttons from staying highlighted, and stops a later
			// mouse up from acting as a button click.
			if (this.CloseHover || this.AutoHideHover)
			{
				CloseHover		= false;
				AutoHideHover	= false;
				InvalidateCaption();
			}
		}

		/// <summary>
		/// Double-clicks on the caption buttons are ignored. Outside design mode and when not
		/// autohidden, a double-click on the caption toggles the state: a docked panel pops out,
		/// and a floating one returns to LastHost when that is known. Cursor.Position is used
		/// because the event carries no coordinates.
		/// </summary>
		protected override void OnDoubleClick(EventArgs e)
		{
			base.OnDoubleClick (e);

			if(this.CloseHover || this.AutoHideHover)
			{
				return;
			}

			if (this.DesignMode == false && this.AutoHide == false)
			{
				Rectangle captionBounds = new Rectangle(0, 0, this.ClientRectangle.Width, CAPTIONHEIGHT);
				if (captionBounds.Contains(this.PointToClient(Cursor.Position)))
				{
					if (this.Parent is DockHost)
					{
						this.Pop();
					}
					else if (floatForm != null && LastHost != null)
					{
						this.Push(LastHost, this.LastOffset);
					}
				}
			}
		}


		#region Inner Classes

		/// <summary>
		/// A typed list of panels: only code in this assembly can add or remove entries, while
		/// others can read them by index.
		/// </summary>
		public class DockPanelCollection : CollectionBase
		{
			internal void Add(DockPanel panel)
			{
				this.List.Add(panel);
			}

			internal void Remove(DockPanel panel)
			{
				this.List.Remove(panel);
			}

			public DockPanel this[int index]
			{
				get
				{
					return (DockPanel) this.List[index];
				}
			}
		}


		/// <summary>
		/// Replaces the panel's child collection so that only DockControl tabs can be added and
		/// SelectedTab always refers to a current child or null.
		/// </summary>
		private class DockPanelControlCollection : Control.ControlCollection
		{
			private DockPanel owner = null;

			public DockPanelControlCollection(Control owner) : base(owner)
			{
				this.owner = (DockPanel) owner;
			}

			/// <summary>
			/// Throws ArgumentException for anything other than a DockControl. Only the first tab
			/// added to an empty selection becomes selected; later additions leave the selection
			/// alone. When the panel sits in a DockHost, every tab is registered in the host's
			/// layout controls, without duplicates.
			/// </summary>
			public override void Add(Control value)
			{

				if (!(value is DockControl))
				{
					throw new ArgumentException("Only DockControl instances can be added to this control.");
				}
				// Under Mono a tab that already has a window shows nothing when it moves into a new
				// panel that has none yet, so the panel gets its window first.
				if (value.IsHandleCreated && !owner.IsHandleCreated)
				{
					owner.CreateHandle();
				}
				base.Add(value);

				// If we have no selected tab, select the tab that was just added.
				if (owner.SelectedTab == null)
				{
					owner.SelectedTab = (DockControl) value;
				}
				if (this.owner.Parent is DockHost)
				{
					DockHost host = (DockHost) this.owner.Parent;
					foreach (DockControl control in this.owner.Controls)
					{
						if (!host.LayoutInfo.Controls.Contains(control))
						{
							host.LayoutInfo.Controls.Add(control);
						}
					}
				}

			}
			
			/// <summary>
			/// If nothing is selected afterwards, the control at index 0 becomes the selected tab.
			/// </summary>
			public override void AddRange(Control[] controls)
			{
				base.AddRange(controls);

				if (owner.SelectedTab == null)
				{
					owner.SelectedTab = (DockControl) this[0];
				}
			}

			/// <summary>
			/// When the selected tab is removed, selection moves to the first remaining tab, or to
			/// null when none are left, and the setter then relays out. With A, B and C and B
			/// selected, removing B selects A.
			/// </summary>
			public override void Remove(Control value)
			{
				bool removingActiveTab = false;
				if (owner.SelectedTab == value)
				{
					removingActiveTab = true;
				}

				base.Remove(value);
				if (removingActiveTab)
				{
					if (this.Count == 0)
					{
						owner.SelectedTab = null;
					}
					else
					{
						owner.SelectedTab = (DockControl) this[0];
					}
				}
			}
		}

		#endregion Inner Classes
	}
}
