// Stand-in for the DotNetWidgets controls that DungeonArt's form uses: DotNetToolbar, its
// buttons (DotNetToolbarButtonItem), their collection and the ButtonClick event arguments.
// Written from how Form1 calls them; not the published DotNetWidgets library.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DotNetWidgets
{
    /// <summary>Arguments of <see cref="DotNetToolbar.ButtonClick"/>: the button clicked.</summary>
    public class DotNetToolbarItemClickEventArgs : EventArgs
    {
        public DotNetToolbarItemClickEventArgs(DotNetToolbarButtonItem button)
        {
            Button = button;
        }

        public DotNetToolbarButtonItem Button { get; }
    }

    public delegate void DotNetToolbarItemClickEventHandler(object sender, DotNetToolbarItemClickEventArgs e);

    /// <summary>One button of a <see cref="DotNetToolbar"/>.</summary>
    [ToolboxItem(false), DesignTimeVisible(false)]
    public class DotNetToolbarButtonItem : Component
    {
        private int imageIndex = -1;
        private string toolTipText = "";
        private bool pushed;

        // The toolbar this button was added to (set by its Buttons collection), or null.
        internal DotNetToolbar Toolbar { get; set; }

        /// <summary>Index of the button's image in the toolbar's ImageList; -1 for none.</summary>
        [DefaultValue(-1)]
        public int ImageIndex
        {
            get { return imageIndex; }
            set
            {
                if (imageIndex == value) return;
                imageIndex = value;
                Toolbar?.Invalidate();
            }
        }

        /// <summary>The text shown as tooltip while the mouse is over the button.</summary>
        [DefaultValue("")]
        public string ToolTipText
        {
            get { return toolTipText; }
            set
            {
                toolTipText = value ?? "";
            }
        }

        /// <summary>Whether the button is drawn pressed in.</summary>
        [DefaultValue(false)]
        public bool Pushed
        {
            get { return pushed; }
            set
            {
                if (pushed == value) return;
                pushed = value;
                Toolbar?.Invalidate();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && Toolbar != null)
                Toolbar.Buttons.Remove(this);
            base.Dispose(disposing);
        }
    }

    /// <summary>The buttons of a <see cref="DotNetToolbar"/>, left to right.</summary>
    public class DotNetToolbarButtonCollection : Collection<DotNetToolbarButtonItem>
    {
        private readonly DotNetToolbar owner;

        internal DotNetToolbarButtonCollection(DotNetToolbar owner)
        {
            this.owner = owner;
        }

        protected override void InsertItem(int index, DotNetToolbarButtonItem item)
        {
            if (item == null) throw new ArgumentNullException(nameof(item));
            if (item.Toolbar != null)
            {
                // A button belongs to one toolbar, once.
                if (item.Toolbar == owner && IndexOf(item) < index) index--;
                item.Toolbar.Buttons.Remove(item);
            }
            base.InsertItem(index, item);
            item.Toolbar = owner;
            owner.ButtonsChanged();
        }

        protected override void SetItem(int index, DotNetToolbarButtonItem item)
        {
            if (item == null) throw new ArgumentNullException(nameof(item));
            this[index].Toolbar = null;
            base.SetItem(index, item);
            item.Toolbar = owner;
            owner.ButtonsChanged();
        }

        protected override void RemoveItem(int index)
        {
            this[index].Toolbar = null;
            base.RemoveItem(index);
            owner.ButtonsChanged();
        }

        protected override void ClearItems()
        {
            foreach (DotNetToolbarButtonItem b in this)
                b.Toolbar = null;
            base.ClearItems();
            owner.ButtonsChanged();
        }
    }

    /// <summary>
    /// A strip of image buttons, docked to the top by default. A click on a button raises
    /// <see cref="ButtonClick"/>; pushed buttons are drawn pressed in, the one under the mouse is
    /// highlighted and its ToolTipText shown as tooltip.
    /// </summary>
    [DefaultEvent("ButtonClick")]
    public class DotNetToolbar : Control
    {
        private const int ButtonWidth = 23;
        private const int ButtonHeight = 22;
        private const int LeftGap = 3;  // left of the first button
        private const int Spacing = 1;  // between buttons

        private ImageList imageList;
        private readonly ToolTip toolTip = new ToolTip();
        private readonly Timer tipTimer = new Timer { Interval = 500 };
        private int hotIndex = -1;
        private int pressedIndex = -1;

        public DotNetToolbar()
        {
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint |
                     ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
            SetStyle(ControlStyles.Selectable, false);
            Buttons = new DotNetToolbarButtonCollection(this);
            tipTimer.Tick += TipTimerTick;
            Dock = DockStyle.Top;
        }

        /// <summary>Raised when a button is clicked with the left mouse button.</summary>
        public event DotNetToolbarItemClickEventHandler ButtonClick;

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public DotNetToolbarButtonCollection Buttons { get; }

        /// <summary>The images the buttons show, by their ImageIndex.</summary>
        [DefaultValue(null)]
        public ImageList ImageList
        {
            get { return imageList; }
            set
            {
                if (imageList == value) return;
                if (imageList != null) imageList.Disposed -= ImageListDisposed;
                imageList = value;
                if (imageList != null) imageList.Disposed += ImageListDisposed;
                Invalidate();
            }
        }

        protected override Size DefaultSize => new Size(200, 26);

        // The bounds of the button at index, in client coordinates.
        internal Rectangle GetButtonBounds(int index)
        {
            int top = Math.Max(0, (ClientSize.Height - ButtonHeight) / 2);
            return new Rectangle(LeftGap + index * (ButtonWidth + Spacing), top, ButtonWidth, ButtonHeight);
        }

        // The index of the button at p, or -1.
        internal int ButtonIndexAt(Point p)
        {
            for (int i = 0; i < Buttons.Count; i++)
                if (GetButtonBounds(i).Contains(p))
                    return i;
            return -1;
        }

        internal void ButtonsChanged()
        {
            hotIndex = pressedIndex = -1;
            HideTip();
            Invalidate();
        }

        // The tooltip follows the hovered button: it is hidden when the mouse moves to another
        // button (or off the buttons) and shown for the new one after the hover delay.
        private void HideTip()
        {
            tipTimer.Stop();
            toolTip.Hide(this);
        }

        private void TipTimerTick(object sender, EventArgs e)
        {
            tipTimer.Stop();
            if (hotIndex < 0 || hotIndex >= Buttons.Count || pressedIndex >= 0) return;
            string text = Buttons[hotIndex].ToolTipText;
            if (text.Length == 0) return;
            Rectangle r = GetButtonBounds(hotIndex);
            toolTip.Show(text, this, r.Left, r.Bottom + 2, 5000);
        }

        private void ImageListDisposed(object sender, EventArgs e)
        {
            ImageList = null;
        }

        private void SetHot(int index)
        {
            if (hotIndex == index) return;
            hotIndex = index;
            HideTip();
            if (index >= 0)
                tipTimer.Start();
            Invalidate();
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            SetHot(ButtonIndexAt(e.Location));
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            SetHot(-1);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button != MouseButtons.Left) return;
            HideTip();
            pressedIndex = ButtonIndexAt(e.Location);
            hotIndex = pressedIndex;
            Invalidate();
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (e.Button != MouseButtons.Left) return;
            int pressed = pressedIndex;
            pressedIndex = -1;
            int index = ButtonIndexAt(e.Location);
            SetHot(index);
            Invalidate();
            if (pressed >= 0 && pressed == index)
                ButtonClick?.Invoke(this, new DotNetToolbarItemClickEventArgs(Buttons[index]));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.Clear(BackColor);
            using (Pen light = new Pen(SystemColors.ControlLightLight))
            using (Pen dark = new Pen(SystemColors.ControlDark))
            {
                g.DrawLine(light, 0, 0, Width, 0);
                g.DrawLine(dark, 0, Height - 1, Width, Height - 1);
            }

            for (int i = 0; i < Buttons.Count; i++)
            {
                DotNetToolbarButtonItem b = Buttons[i];
                Rectangle r = GetButtonBounds(i);
                bool down = b.Pushed || (i == pressedIndex && i == hotIndex);
                bool hot = i == hotIndex;
                if (down || hot)
                {
                    int alpha = down ? (hot ? 110 : 70) : 40;
                    using (Brush fill = new SolidBrush(Color.FromArgb(alpha, SystemColors.Highlight)))
                        g.FillRectangle(fill, r);
                    if (down)
                        ControlPaint.DrawBorder3D(g, r, Border3DStyle.SunkenOuter);
                    else
                        using (Pen border = new Pen(SystemColors.Highlight))
                            g.DrawRectangle(border, r.X, r.Y, r.Width - 1, r.Height - 1);
                }
                else
                    ControlPaint.DrawBorder3D(g, r, Border3DStyle.RaisedInner);

                if (imageList != null && b.ImageIndex >= 0 && b.ImageIndex < imageList.Images.Count)
                {
                    Size s = imageList.ImageSize;
                    int x = r.X + (r.Width - s.Width) / 2 + (down ? 1 : 0);
                    int y = r.Y + (r.Height - s.Height) / 2 + (down ? 1 : 0);
                    if (Enabled)
                        imageList.Draw(g, x, y, b.ImageIndex);
                    else
                        ControlPaint.DrawImageDisabled(g, imageList.Images[b.ImageIndex], x, y, BackColor);
                }
            }
            base.OnPaint(e);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                tipTimer.Dispose();
                toolTip.Dispose();
                ImageList = null;
            }
            base.Dispose(disposing);
        }
    }
}
