// Stand-in for the BetterListView library: empty text and tooltip descriptions.
using System.Drawing;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView {

    // Text drawn when the list has no items.
    public class BetterListViewEmptyText {
        public BetterListViewEmptyText(string text, Font font, Color color) {
            Text = text ?? string.Empty;
            Font = font;
            Color = color;
        }

        internal string Text { get; private set; }

        // Null: the list's font.
        internal Font Font { get; private set; }

        // Color.Empty: the default colour.
        internal Color Color { get; private set; }
    }

    // A tooltip shown over one part of an element (or a custom area relative to the element).
    public class BetterListViewToolTipInfo {
        public BetterListViewToolTipInfo(BetterListViewToolTipLocation location, string text)
            : this(location, text, false, Color.Empty, Color.Empty, false, true, true, ToolTipIcon.None, string.Empty) {
        }

        public BetterListViewToolTipInfo(Rectangle customBounds, string text)
            : this(BetterListViewToolTipLocation.Custom, text) {
            CustomBounds = customBounds;
        }

        public BetterListViewToolTipInfo(BetterListViewToolTipLocation location, string text, bool isBalloon, Color foreColor, Color backColor, bool showAlways, bool useAnimation, bool useFading, ToolTipIcon toolTipIcon, string toolTipTitle) {
            Location = location;
            Text = text ?? string.Empty;
            IsBalloon = isBalloon;
            ForeColor = foreColor;
            BackColor = backColor;
            ShowAlways = showAlways;
            UseAnimation = useAnimation;
            UseFading = useFading;
            ToolTipIcon = toolTipIcon;
            ToolTipTitle = toolTipTitle ?? string.Empty;
        }

        public static implicit operator BetterListViewToolTipInfo(string text) {
            return new BetterListViewToolTipInfo(BetterListViewToolTipLocation.Center, text);
        }

        // True: the list raises DrawToolTip to paint this tooltip.
        public bool ToolTipOwnerDraw { get; set; }

        internal BetterListViewToolTipLocation Location { get; private set; }

        // For Location = Custom made from a rectangle: the area relative to the element
        // (empty: the whole element).
        internal Rectangle CustomBounds { get; private set; }

        internal string Text { get; private set; }

        internal bool IsBalloon { get; private set; }

        internal Color ForeColor { get; private set; }

        internal Color BackColor { get; private set; }

        internal bool ShowAlways { get; private set; }

        internal bool UseAnimation { get; private set; }

        internal bool UseFading { get; private set; }

        internal ToolTipIcon ToolTipIcon { get; private set; }

        internal string ToolTipTitle { get; private set; }
    }
}
