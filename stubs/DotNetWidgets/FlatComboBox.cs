// Stand-in for the DotNetWidgets controls that DungeonArt's form uses: FlatComboBox.
// Written from how Form1 calls it; not the published DotNetWidgets library.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DotNetWidgets
{
    /// <summary>
    /// A ComboBox with a flat border that shows <see cref="InitialText"/> while no item is chosen.
    /// </summary>
    public class FlatComboBox : ComboBox
    {
        private string initialText = "";

        public FlatComboBox()
        {
            FlatStyle = FlatStyle.Flat;
        }

        /// <summary>The text shown while nothing is chosen (SelectedIndex is -1).</summary>
        [DefaultValue("")]
        public string InitialText
        {
            get { return initialText; }
            set
            {
                initialText = value ?? "";
                if (SelectedIndex < 0 && DropDownStyle != ComboBoxStyle.DropDownList)
                    base.Text = initialText;
                Invalidate();
            }
        }

        /// <summary>
        /// On a DropDownList combo, setting Text selects the item whose text matches it (raising
        /// SelectedIndexChanged); with no match the selection is left as it was.
        /// </summary>
        public override string Text
        {
            get { return base.Text; }
            set
            {
                if (DropDownStyle == ComboBoxStyle.DropDownList)
                {
                    int i = value == null ? -1 : FindStringExact(value);
                    if (i >= 0)
                    {
                        if (i != SelectedIndex)
                            SelectedIndex = i;
                        return;
                    }
                }
                base.Text = value;
            }
        }

        protected override void OnCreateControl()
        {
            base.OnCreateControl();
            if (SelectedIndex < 0 && DropDownStyle != ComboBoxStyle.DropDownList && initialText.Length > 0
                && string.IsNullOrEmpty(base.Text))
                base.Text = initialText;
        }

        /// <summary>
        /// A DropDownList shows no text of its own while nothing is chosen: draw InitialText
        /// over its text area then.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            base.WndProc(ref m);
            const int WM_PAINT = 0x000F;
            if (m.Msg == WM_PAINT && SelectedIndex < 0 && initialText.Length > 0
                && DropDownStyle == ComboBoxStyle.DropDownList && IsHandleCreated)
            {
                using (Graphics g = CreateGraphics())
                {
                    Rectangle r = new Rectangle(3, 3, Width - SystemInformation.VerticalScrollBarWidth - 6,
                        Height - 6);
                using (StringFormat sf = new StringFormat { LineAlignment = StringAlignment.Center,
                    Trimming = StringTrimming.EllipsisCharacter, FormatFlags = StringFormatFlags.NoWrap })
                    g.DrawString(initialText, Font, SystemBrushes.GrayText, r, sf);
                }
            }
        }
    }
}
