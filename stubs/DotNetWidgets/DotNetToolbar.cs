// Stand-in for the DotNetWidgets controls that DungeonArt's form uses: DotNetToolbar, its
// buttons (DotNetToolbarButtonItem), their collection and the ButtonClick event arguments.
// Written from how Form1 calls them; not the published DotNetWidgets library.
using System;
using System.Collections.ObjectModel;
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
    public class DotNetToolbarButtonItem
    {
        private bool pushed;

        // The toolbar this button was added to, or null.
        internal DotNetToolbar Toolbar;

        /// <summary>Index of the button's image in the toolbar's ImageList; -1 for none.</summary>
        public int ImageIndex { get; set; } = -1;

        /// <summary>The text shown as tooltip while the mouse is over the button.</summary>
        public string ToolTipText { get; set; } = "";

        /// <summary>Whether the button is drawn pressed in.</summary>
        public bool Pushed
        {
            get { return pushed; }
            set
            {
                pushed = value;
                Toolbar?.Invalidate();
            }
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
            base.InsertItem(index, item);
            item.Toolbar = owner;
            owner.Invalidate();
        }
    }

    /// <summary>
    /// A strip of image buttons, docked to the top by default. A left click on a button raises
    /// <see cref="ButtonClick"/>; pushed buttons are drawn pressed in, and the ToolTipText of the
    /// button under the mouse is shown as tooltip.
    /// </summary>
    public class DotNetToolbar : Control
    {
        private const int ButtonWidth = 23;
        private const int ButtonHeight = 22;

        private readonly ToolTip toolTip = new ToolTip();
        private int tipIndex = -1;  // the button whose tooltip is shown, or -1

        public DotNetToolbar()
        {
            Buttons = new DotNetToolbarButtonCollection(this);
            Dock = DockStyle.Top;
        }

        /// <summary>Raised when a button is clicked with the left mouse button.</summary>
        public event DotNetToolbarItemClickEventHandler ButtonClick;

        public DotNetToolbarButtonCollection Buttons { get; }

        /// <summary>The images the buttons show, by their ImageIndex.</summary>
        public ImageList ImageList { get; set; }

        protected override Size DefaultSize => new Size(200, 26);

        // The bounds of the button at index, in client coordinates.
        internal Rectangle GetButtonBounds(int index)
        {
            return new Rectangle(3 + index * (ButtonWidth + 1), (Height - ButtonHeight) / 2, ButtonWidth, ButtonHeight);
        }

        // The index of the button at p, or -1.
        private int ButtonIndexAt(Point p)
        {
            for (int i = 0; i < Buttons.Count; i++)
                if (GetButtonBounds(i).Contains(p))
                    return i;
            return -1;
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            int index = ButtonIndexAt(e.Location);
            if (index == tipIndex)
                return;
            tipIndex = index;
            toolTip.Hide(this);
            if (index >= 0)
                toolTip.Show(Buttons[index].ToolTipText, this, GetButtonBounds(index).Left, Height, 5000);
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
            tipIndex = -1;
            toolTip.Hide(this);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            int index = ButtonIndexAt(e.Location);
            if (e.Button == MouseButtons.Left && index >= 0)
                ButtonClick?.Invoke(this, new DotNetToolbarItemClickEventArgs(Buttons[index]));
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            for (int i = 0; i < Buttons.Count; i++)
            {
                DotNetToolbarButtonItem b = Buttons[i];
                Rectangle r = GetButtonBounds(i);
                if (b.Pushed)
                    using (Brush fill = new SolidBrush(Color.FromArgb(110, SystemColors.Highlight)))
                        e.Graphics.FillRectangle(fill, r);
                ControlPaint.DrawBorder3D(e.Graphics, r, b.Pushed ? Border3DStyle.SunkenOuter : Border3DStyle.RaisedInner);
                if (ImageList != null && b.ImageIndex >= 0 && b.ImageIndex < ImageList.Images.Count)
                    ImageList.Draw(e.Graphics, r.X + (r.Width - ImageList.ImageSize.Width) / 2,
                        r.Y + (r.Height - ImageList.ImageSize.Height) / 2, b.ImageIndex);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                toolTip.Dispose();
            base.Dispose(disposing);
        }
    }
}
