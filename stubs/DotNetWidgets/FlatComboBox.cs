// Stand-in for the DotNetWidgets controls that DungeonArt's form uses: FlatComboBox.
// Written from how Form1 calls it; not the published DotNetWidgets library.
using System.Windows.Forms;

namespace DotNetWidgets
{
    /// <summary>A ComboBox with a flat border.</summary>
    public class FlatComboBox : ComboBox
    {
        public FlatComboBox()
        {
            FlatStyle = FlatStyle.Flat;
        }

        /// <summary>The text meant for an empty list; Form1 gives it none, so it is only kept.</summary>
        public string InitialText { get; set; } = "";

        /// <summary>
        /// On a DropDownList combo, setting Text selects the item whose text matches it (raising
        /// SelectedIndexChanged); with no match the selection is left as it was.
        /// </summary>
        public override string Text
        {
            get { return base.Text; }
            set
            {
                int i = value == null ? -1 : FindStringExact(value);
                if (DropDownStyle == ComboBoxStyle.DropDownList && i >= 0)
                    SelectedIndex = i;
                else
                    base.Text = value;
            }
        }
    }
}
