/*
 * Keeps the colours for one layout's panel captions and tab strips as plain properties, each
 * starting at a system colour, so panels follow the system colours until a value is set.
 * SharedDrawing.ColoursOf returns a layout's instance, or one shared default instance for a panel
 * that has no layout yet. DrawCaption reads the four caption colours from it and picks the active
 * or inactive pair by whether the panel holds the focus.
 */
using System.Drawing;
using System.ComponentModel;

namespace DockingSuite
{
    /// <summary>
    /// The colours used to draw the captions and tab strips of the panels of one layout.
    /// </summary>
    public class UIColours
    {
        /// <summary>
        /// The DefaultValue attribute on the property below must stay equal to this starting value.
        /// </summary>
        private bool useCustomTabStripBackColor = false;
        private Color tabStripBackColor = SystemColors.Control;
        private Color tabShadowColor = SystemColors.ControlDark;
        private Color tabHighlightColor = SystemColors.ControlLightLight;
        private Color tabBackColor = SystemColors.Control;
        private Color activeTabText = SystemColors.ControlText;
        private Color inactiveTabText = SystemColors.GrayText;
        /// <summary>
        /// The active caption pair follows the system title-bar colours, while the inactive pair
        /// uses plain control colours rather than SystemColors.InactiveCaption.
        /// </summary>
        private Color activeCaption = SystemColors.ActiveCaption;
        private Color activeCaptionText = SystemColors.ActiveCaptionText;
        private Color inactiveCaption = SystemColors.Control;
        private Color inactiveCaptionText = SystemColors.ControlText;

        [DefaultValue(false)]
        public bool UseCustomTabStripBackColor
        {
            get { return useCustomTabStripBackColor; }
            set { useCustomTabStripBackColor = value; }
        }

        public Color TabStripBackColor
        {
            get { return tabStripBackColor; }
            set { tabStripBackColor = value; }
        }

        public Color TabShadowColor
        {
            get { return tabShadowColor; }
            set { tabShadowColor = value; }
        }

        public Color TabHighlightColor
        {
            get { return tabHighlightColor; }
            set { tabHighlightColor = value; }
        }

        public Color TabBackColor
        {
            get { return tabBackColor; }
            set { tabBackColor = value; }
        }

        public Color ActiveTabText
        {
            get { return activeTabText; }
            set { activeTabText = value; }
        }

        public Color InactiveTabText
        {
            get { return inactiveTabText; }
            set { inactiveTabText = value; }
        }

        public Color ActiveCaption
        {
            get { return activeCaption; }
            set { activeCaption = value; }
        }

        public Color ActiveCaptionText
        {
            get { return activeCaptionText; }
            set { activeCaptionText = value; }
        }

        public Color InactiveCaption
        {
            get { return inactiveCaption; }
            set { inactiveCaption = value; }
        }

        public Color InactiveCaptionText
        {
            get { return inactiveCaptionText; }
            set { inactiveCaptionText = value; }
        }

        /// <summary>
        /// Returns an empty string instead of the type name that object.ToString would give.
        /// </summary>
        public override string ToString()
        {
            return "";
        }
    }
}
