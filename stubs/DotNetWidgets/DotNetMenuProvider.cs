// Stand-in for the DotNetWidgets controls that DungeonArt's form uses: DotNetMenuProvider, which
// draws the form's menu items itself (with images from an ImageList).
// Written from how Form1 calls it; not the published DotNetWidgets library.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DotNetWidgets
{
    /// <summary>
    /// Extends menu items with DrawSpecial and ImageIndex. An item set to draw special is owner
    /// drawn by this provider: an image column (with its image from <see cref="ImageList"/>, if
    /// it has an ImageIndex), its text with the &amp; mnemonic underlined, a highlight when
    /// selected, grey text when disabled and a line when its text is "-". Items on the menu bar
    /// get a plain highlight and no image column.
    /// </summary>
    [ProvideProperty("DrawSpecial", typeof(MenuItem))]
    [ProvideProperty("ImageIndex", typeof(MenuItem))]
    public class DotNetMenuProvider : Component, IExtenderProvider
    {
        private const int ImageColumn = 24;   // width of the image column of a popup item
        private const int ItemHeight = 22;
        private const int SeparatorHeight = 7;
        private const int TextGap = 6;        // between image column and text
        private const int RightGap = 20;      // right of the text (room for a submenu arrow)

        private readonly Dictionary<MenuItem, bool> drawSpecial = new Dictionary<MenuItem, bool>();
        private readonly Dictionary<MenuItem, int> imageIndexes = new Dictionary<MenuItem, int>();
        private ImageList imageList;
        private Form ownerForm;

        public DotNetMenuProvider()
        {
        }

        /// <summary>The images shown by items that have an ImageIndex.</summary>
        [DefaultValue(null)]
        public ImageList ImageList
        {
            get { return imageList; }
            set { imageList = value; }
        }

        /// <summary>
        /// The form whose menu the provider draws. When the form loads, every draw-special item
        /// of its menu is (re)hooked, so items added to their parents after SetDrawSpecial are
        /// drawn too.
        /// </summary>
        [DefaultValue(null)]
        public Form OwnerForm
        {
            get { return ownerForm; }
            set
            {
                if (ownerForm == value) return;
                if (ownerForm != null) ownerForm.Load -= OwnerFormLoad;
                ownerForm = value;
                if (ownerForm != null) ownerForm.Load += OwnerFormLoad;
            }
        }

        bool IExtenderProvider.CanExtend(object extendee)
        {
            return extendee is MenuItem;
        }

        [DefaultValue(false)]
        public bool GetDrawSpecial(MenuItem item)
        {
            bool value;
            return item != null && drawSpecial.TryGetValue(item, out value) && value;
        }

        public void SetDrawSpecial(MenuItem item, bool value)
        {
            if (item == null) throw new ArgumentNullException(nameof(item));
            if (GetDrawSpecial(item) == value) return;
            drawSpecial[item] = value;
            if (value)
            {
                item.MeasureItem += MeasureItem;
                item.DrawItem += DrawItem;
            }
            else
            {
                item.MeasureItem -= MeasureItem;
                item.DrawItem -= DrawItem;
            }
            item.OwnerDraw = value;
        }

        [DefaultValue(-1)]
        public int GetImageIndex(MenuItem item)
        {
            int value;
            return item != null && imageIndexes.TryGetValue(item, out value) ? value : -1;
        }

        public void SetImageIndex(MenuItem item, int value)
        {
            if (item == null) throw new ArgumentNullException(nameof(item));
            imageIndexes[item] = value;
        }

        private void OwnerFormLoad(object sender, EventArgs e)
        {
            if (ownerForm?.Menu != null)
                Hook(ownerForm.Menu.MenuItems);
        }

        private void Hook(Menu.MenuItemCollection items)
        {
            foreach (MenuItem item in items)
            {
                if (GetDrawSpecial(item))
                {
                    item.MeasureItem -= MeasureItem;
                    item.DrawItem -= DrawItem;
                    item.MeasureItem += MeasureItem;
                    item.DrawItem += DrawItem;
                    item.OwnerDraw = true;
                }
                Hook(item.MenuItems);
            }
        }

        private static bool IsTopLevel(MenuItem item)
        {
            return item.Parent is MainMenu;
        }

        private static StringFormat TextFormat(bool topLevel)
        {
            StringFormat sf = new StringFormat();
            sf.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.Show;
            sf.LineAlignment = StringAlignment.Center;
            sf.Alignment = topLevel ? StringAlignment.Center : StringAlignment.Near;
            sf.FormatFlags = StringFormatFlags.NoWrap;
            return sf;
        }

        private static bool IsSeparator(MenuItem item)
        {
            return item.Text == "-";
        }

        private void MeasureItem(object sender, MeasureItemEventArgs e)
        {
            MenuItem item = (MenuItem)sender;
            Font font = SystemInformation.MenuFont;
            if (IsTopLevel(item))
            {
                using (StringFormat sf = TextFormat(true))
                {
                    SizeF s = e.Graphics.MeasureString(item.Text ?? "", font, PointF.Empty, sf);
                    e.ItemWidth = (int)Math.Ceiling(s.Width) + 8;
                    e.ItemHeight = Math.Max(SystemInformation.MenuHeight, (int)Math.Ceiling(s.Height) + 4);
                }
                return;
            }
            if (IsSeparator(item))
            {
                e.ItemWidth = ImageColumn;
                e.ItemHeight = SeparatorHeight;
                return;
            }
            using (StringFormat sf = TextFormat(false))
            {
                SizeF s = e.Graphics.MeasureString(item.Text ?? "", font, PointF.Empty, sf);
                e.ItemWidth = ImageColumn + TextGap + (int)Math.Ceiling(s.Width) + RightGap;
                e.ItemHeight = Math.Max(ItemHeight, (int)Math.Ceiling(s.Height) + 6);
            }
        }

        private void DrawItem(object sender, DrawItemEventArgs e)
        {
            MenuItem item = (MenuItem)sender;
            Graphics g = e.Graphics;
            Rectangle r = e.Bounds;
            Font font = SystemInformation.MenuFont;
            bool enabled = item.Enabled && (e.State & (DrawItemState.Disabled | DrawItemState.Grayed)) == 0;
            bool selected = (e.State & (DrawItemState.Selected | DrawItemState.HotLight)) != 0;

            if (IsTopLevel(item))
            {
                g.FillRectangle(SystemBrushes.Menu, r);
                if (selected && enabled)
                    DrawHighlight(g, r);
                using (StringFormat sf = TextFormat(true))
                    g.DrawString(item.Text ?? "", font, enabled ? SystemBrushes.MenuText : SystemBrushes.GrayText, r, sf);
                return;
            }

            // Popup item: image column on the left, then the text.
            g.FillRectangle(SystemBrushes.Menu, r);
            Rectangle column = new Rectangle(r.X, r.Y, ImageColumn, r.Height);
            g.FillRectangle(SystemBrushes.Control, column);

            if (IsSeparator(item))
            {
                int y = r.Y + r.Height / 2;
                g.DrawLine(SystemPens.ControlDark, r.X + ImageColumn + TextGap, y, r.Right - 1, y);
                g.DrawLine(SystemPens.ControlLightLight, r.X + ImageColumn + TextGap, y + 1, r.Right - 1, y + 1);
                return;
            }

            if (selected && enabled)
                DrawHighlight(g, r);

            int index = GetImageIndex(item);
            if (imageList != null && index >= 0 && index < imageList.Images.Count)
            {
                Size s = imageList.ImageSize;
                int x = r.X + (ImageColumn - s.Width) / 2;
                int y = r.Y + (r.Height - s.Height) / 2;
                if (enabled)
                    imageList.Draw(g, x, y, index);
                else
                    ControlPaint.DrawImageDisabled(g, imageList.Images[index], x, y, SystemColors.Menu);
            }

            Rectangle textRect = new Rectangle(r.X + ImageColumn + TextGap, r.Y, r.Width - ImageColumn - TextGap - 4, r.Height);
            using (StringFormat sf = TextFormat(false))
                g.DrawString(item.Text ?? "", font, enabled ? SystemBrushes.MenuText : SystemBrushes.GrayText, textRect, sf);
        }

        private static void DrawHighlight(Graphics g, Rectangle r)
        {
            Rectangle h = new Rectangle(r.X + 1, r.Y + 1, r.Width - 3, r.Height - 3);
            using (Brush fill = new SolidBrush(Color.FromArgb(60, SystemColors.Highlight)))
                g.FillRectangle(fill, h);
            using (Pen border = new Pen(SystemColors.Highlight))
                g.DrawRectangle(border, h);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                foreach (KeyValuePair<MenuItem, bool> pair in drawSpecial)
                {
                    pair.Key.MeasureItem -= MeasureItem;
                    pair.Key.DrawItem -= DrawItem;
                }
                drawSpecial.Clear();
                imageIndexes.Clear();
                OwnerForm = null;
            }
            base.Dispose(disposing);
        }
    }
}
