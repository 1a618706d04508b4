// Stand-in for the DotNetWidgets controls that DungeonArt's form uses: DotNetMenuProvider, which
// draws the form's menu items itself (with images from an ImageList).
// Written from how Form1 calls it; not the published DotNetWidgets library.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Text;
using System.Windows.Forms;

namespace DotNetWidgets
{
    /// <summary>
    /// Draws the menu items set to draw special: their text, their image from
    /// <see cref="ImageList"/> where they have an ImageIndex, a line when their text is "-", a
    /// highlight while selected and grey text while disabled. Items on the menu bar have no
    /// image column.
    /// </summary>
    public class DotNetMenuProvider : Component
    {
        private const int ImageColumn = 24;

        private static readonly StringFormat TextFormat = new StringFormat
        {
            HotkeyPrefix = HotkeyPrefix.Hide,
            LineAlignment = StringAlignment.Center,
            FormatFlags = StringFormatFlags.NoWrap
        };

        private readonly Dictionary<MenuItem, int> imageIndexes = new Dictionary<MenuItem, int>();

        /// <summary>The images shown by items that have an ImageIndex.</summary>
        public ImageList ImageList { get; set; }

        /// <summary>The form whose menu the provider draws.</summary>
        public Form OwnerForm { get; set; }

        public void SetDrawSpecial(MenuItem item, bool value)
        {
            item.MeasureItem -= MeasureItem;
            item.DrawItem -= DrawItem;
            if (value)
            {
                item.MeasureItem += MeasureItem;
                item.DrawItem += DrawItem;
            }
            item.OwnerDraw = value;
        }

        public void SetImageIndex(MenuItem item, int value)
        {
            imageIndexes[item] = value;
        }

        // Where an item's text starts.
        private static int TextLeft(MenuItem item)
        {
            return item.Parent is MainMenu ? 4 : ImageColumn + 6;
        }

        private void MeasureItem(object sender, MeasureItemEventArgs e)
        {
            MenuItem item = (MenuItem)sender;
            if (item.Text == "-")
            {
                e.ItemHeight = 7;
                return;
            }
            SizeF s = e.Graphics.MeasureString(item.Text, SystemInformation.MenuFont, PointF.Empty, TextFormat);
            e.ItemWidth = 2 * TextLeft(item) + (int)Math.Ceiling(s.Width);
            e.ItemHeight = Math.Max(SystemInformation.MenuHeight, (int)Math.Ceiling(s.Height) + 6);
        }

        private void DrawItem(object sender, DrawItemEventArgs e)
        {
            MenuItem item = (MenuItem)sender;
            Rectangle r = e.Bounds;
            e.Graphics.FillRectangle(SystemBrushes.Menu, r);
            if (item.Text == "-")
            {
                e.Graphics.DrawLine(SystemPens.ControlDark, r.X + TextLeft(item), r.Y + r.Height / 2, r.Right, r.Y + r.Height / 2);
                return;
            }
            if (item.Enabled && (e.State & (DrawItemState.Selected | DrawItemState.HotLight)) != 0)
                using (Brush highlight = new SolidBrush(Color.FromArgb(60, SystemColors.Highlight)))
                    e.Graphics.FillRectangle(highlight, r);
            int index;
            if (ImageList != null && imageIndexes.TryGetValue(item, out index) && index >= 0 && index < ImageList.Images.Count)
                ImageList.Draw(e.Graphics, r.X + (ImageColumn - ImageList.ImageSize.Width) / 2,
                    r.Y + (r.Height - ImageList.ImageSize.Height) / 2, index);
            r.X += TextLeft(item);
            r.Width -= TextLeft(item);
            e.Graphics.DrawString(item.Text, SystemInformation.MenuFont,
                item.Enabled ? SystemBrushes.MenuText : SystemBrushes.GrayText, r, TextFormat);
        }
    }
}
