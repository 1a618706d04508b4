// Stand-in for the DotNetWidgets controls that DungeonArt's form uses: DotNetMenuProvider, which
// draws the form's menu items itself (with images from an ImageList).
// Written from how Form1 calls it; not the published DotNetWidgets library.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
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

        /// <summary>The form whose menu the provider draws.</summary>
        [DefaultValue(null)]
        public Form OwnerForm
        {
            get { return ownerForm; }
            set { ownerForm = value; }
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

        private static bool IsTopLevel(MenuItem item)
        {
            return item.Parent is MainMenu;
        }

        private static StringFormat TextFormat(bool topLevel)
        {
            // The mnemonic is drawn by DrawMenuText: libgdiplus drops the HotkeyPrefix.Show
            // underline at some font sizes (8.25 pt among them).
            StringFormat sf = new StringFormat();
            sf.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
            sf.LineAlignment = StringAlignment.Center;
            sf.Alignment = topLevel ? StringAlignment.Center : StringAlignment.Near;
            sf.FormatFlags = StringFormatFlags.NoWrap;
            return sf;
        }

        // The text without its & prefixes ("&&" stands for "&"); mnemonic is the index in it of
        // the character after the first single &, or -1.
        private static string StripMnemonic(string text, out int mnemonic)
        {
            mnemonic = -1;
            StringBuilder sb = new StringBuilder(text.Length);
            for (int i = 0; i < text.Length; i++)
            {
                if (text[i] == '&' && i + 1 < text.Length)
                {
                    i++;
                    if (text[i] != '&' && mnemonic < 0)
                        mnemonic = sb.Length;
                }
                sb.Append(text[i]);
            }
            return sb.ToString();
        }

        // Draws a menu item's text with its mnemonic character underlined.
        private static void DrawMenuText(Graphics g, string text, Font font, Brush brush, Rectangle r, bool topLevel)
        {
            int mnemonic;
            string plain = StripMnemonic(text ?? "", out mnemonic);
            using (StringFormat sf = TextFormat(topLevel))
            {
                g.DrawString(plain, font, brush, r, sf);
                if (mnemonic < 0 || char.IsWhiteSpace(plain[mnemonic])) return;
                sf.SetMeasurableCharacterRanges(new[] { new CharacterRange(mnemonic, 1) });
                Region[] regions = g.MeasureCharacterRanges(plain, font, r, sf);
                RectangleF c = regions[0].GetBounds(g);
                foreach (Region region in regions) region.Dispose();
                FontFamily family = font.FontFamily;
                float ascent = font.GetHeight(g) * family.GetCellAscent(font.Style) / family.GetLineSpacing(font.Style);
                int y = (int)Math.Round(c.Top + ascent) + 2;
                using (Pen pen = new Pen(brush))
                    g.DrawLine(pen, (int)Math.Round(c.Left), y, (int)Math.Round(c.Right) - 1, y);
            }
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
                    int mnemonic;
                    SizeF s = e.Graphics.MeasureString(StripMnemonic(item.Text ?? "", out mnemonic), font, PointF.Empty, sf);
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
                int mnemonic;
                SizeF s = e.Graphics.MeasureString(StripMnemonic(item.Text ?? "", out mnemonic), font, PointF.Empty, sf);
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
                DrawMenuText(g, item.Text, font, enabled ? SystemBrushes.MenuText : SystemBrushes.GrayText, r, true);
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
            DrawMenuText(g, item.Text, font, enabled ? SystemBrushes.MenuText : SystemBrushes.GrayText, textRect, false);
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
