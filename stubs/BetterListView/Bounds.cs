// Part of the stand-in for the list view library that the samples call: the bounds objects that
// the layout hands out (items, sub-items, groups, column headers), the item state, invalidation
// and hit-test results, and the Painter helper. All rectangles are in client coordinates.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView {

    /// <summary>Where an item sits: its slot, its frame, its content area, its selection.</summary>
    public class BetterListViewItemBounds {

        internal BetterListViewItemBounds() {
            this.SubItemBounds = new List<BetterListViewSubItemBounds>();
        }

        /// <summary>The slot including the outer padding (spacing) around the item.</summary>
        public Rectangle BoundsSpacing { get; internal set; }

        /// <summary>The item frame (the row in Details view, the cell in the icon views).</summary>
        public Rectangle BoundsOuter { get; internal set; }

        /// <summary>The frame less the inner padding: where the content goes.</summary>
        public Rectangle BoundsInner { get; internal set; }

        /// <summary>The area painted as selected (image and text; the whole row with FullRowSelect).</summary>
        public Rectangle BoundsSelection { get; internal set; }

        /// <summary>One entry per column (a single entry without columns or outside Details view).</summary>
        public IList<BetterListViewSubItemBounds> SubItemBounds { get; private set; }

        internal Rectangle BoundsExpandButton { get; set; }

        internal Rectangle BoundsCheckBox { get; set; }

        internal void Offset(int dx, int dy) {
            this.BoundsSpacing = Moved(this.BoundsSpacing, dx, dy);
            this.BoundsOuter = Moved(this.BoundsOuter, dx, dy);
            this.BoundsInner = Moved(this.BoundsInner, dx, dy);
            this.BoundsSelection = Moved(this.BoundsSelection, dx, dy);
            this.BoundsExpandButton = Moved(this.BoundsExpandButton, dx, dy);
            this.BoundsCheckBox = Moved(this.BoundsCheckBox, dx, dy);
            foreach (BetterListViewSubItemBounds subItemBounds in this.SubItemBounds) subItemBounds.Offset(dx, dy);
        }

        internal static Rectangle Moved(Rectangle rectangle, int dx, int dy) {
            if (rectangle.IsEmpty) return rectangle;
            rectangle.Offset(dx, dy);
            return rectangle;
        }
    }

    /// <summary>Where a sub-item (a cell) sits.</summary>
    public class BetterListViewSubItemBounds {

        internal BetterListViewSubItemBounds() {
        }

        /// <summary>The content area of the cell (after indent, expand button and check box).</summary>
        public Rectangle BoundsInner { get; internal set; }

        private Rectangle boundsText;
        private bool boundsTextKnown;

        /// <summary>Where the painted text lies (empty without text), measured when first asked for.</summary>
        public Rectangle BoundsText {
            get {
                if (!this.boundsTextKnown) {
                    this.boundsText = this.TextMeasure != null ? this.TextMeasure(this.BoundsTextArea) : Rectangle.Empty;
                    this.boundsTextKnown = true;
                }
                return this.boundsText;
            }
        }

        /// <summary>The room the text is drawn and aligned in.</summary>
        internal Rectangle BoundsTextArea { get; set; }

        /// <summary>Gives the painted text's place in a text area.</summary>
        internal Func<Rectangle, Rectangle> TextMeasure { get; set; }

        internal Rectangle BoundsOuter { get; set; }

        internal Rectangle BoundsImage { get; set; }

        internal Rectangle BoundsCheckBox { get; set; }

        internal void Offset(int dx, int dy) {
            this.BoundsInner = BetterListViewItemBounds.Moved(this.BoundsInner, dx, dy);
            this.boundsText = BetterListViewItemBounds.Moved(this.boundsText, dx, dy);
            this.BoundsTextArea = BetterListViewItemBounds.Moved(this.BoundsTextArea, dx, dy);
            this.BoundsOuter = BetterListViewItemBounds.Moved(this.BoundsOuter, dx, dy);
            this.BoundsImage = BetterListViewItemBounds.Moved(this.BoundsImage, dx, dy);
            this.BoundsCheckBox = BetterListViewItemBounds.Moved(this.BoundsCheckBox, dx, dy);
        }
    }

    /// <summary>Where a group header sits.</summary>
    public class BetterListViewGroupBounds {

        internal BetterListViewGroupBounds() {
        }

        /// <summary>The header frame less the inner padding.</summary>
        public Rectangle BoundsInner { get; internal set; }

        /// <summary>The area painted as selected or highlighted.</summary>
        public Rectangle BoundsSelection { get; internal set; }

        /// <summary>Where the header text is drawn (as wide as the text).</summary>
        public Rectangle BoundsText { get; internal set; }

        /// <summary>The expand button; empty when the group has none.</summary>
        public Rectangle BoundsExpandButton { get; internal set; }

        internal Rectangle BoundsOuter { get; set; }

        internal Rectangle BoundsImage { get; set; }

        internal void Offset(int dx, int dy) {
            this.BoundsInner = BetterListViewItemBounds.Moved(this.BoundsInner, dx, dy);
            this.BoundsSelection = BetterListViewItemBounds.Moved(this.BoundsSelection, dx, dy);
            this.BoundsText = BetterListViewItemBounds.Moved(this.BoundsText, dx, dy);
            this.BoundsExpandButton = BetterListViewItemBounds.Moved(this.BoundsExpandButton, dx, dy);
            this.BoundsOuter = BetterListViewItemBounds.Moved(this.BoundsOuter, dx, dy);
            this.BoundsImage = BetterListViewItemBounds.Moved(this.BoundsImage, dx, dy);
        }
    }

    /// <summary>Where a column header sits.</summary>
    public class BetterListViewColumnHeaderBounds {

        internal BetterListViewColumnHeaderBounds() {
        }

        /// <summary>The whole header cell.</summary>
        public Rectangle BoundsOuter { get; internal set; }

        internal Rectangle BoundsImage { get; set; }

        internal Rectangle BoundsText { get; set; }

        internal void Offset(int dx, int dy) {
            this.BoundsOuter = BetterListViewItemBounds.Moved(this.BoundsOuter, dx, dy);
            this.BoundsImage = BetterListViewItemBounds.Moved(this.BoundsImage, dx, dy);
            this.BoundsText = BetterListViewItemBounds.Moved(this.BoundsText, dx, dy);
        }
    }

    /// <summary>The state an item is drawn in.</summary>
    public class BetterListViewItemStateInfo {

        internal BetterListViewItemStateInfo(BetterListViewStates itemState) {
            this.ItemState = itemState;
        }

        public BetterListViewStates ItemState { get; private set; }
    }

    /// <summary>The part of the control that is being repainted.</summary>
    public class BetterListViewInvalidationInfo {

        internal BetterListViewInvalidationInfo() {
        }

        /// <summary>The repainted rectangle; empty means the whole inner client area.</summary>
        public Rectangle Region { get; internal set; }
    }

    /// <summary>What lies at a point of the control.</summary>
    public class BetterListViewHitTestInfo {

        /// <summary>Unnamed parts of <see cref="BetterListViewHitTestLocations"/> (bits from 0x100 up).</summary>
        internal const BetterListViewHitTestLocations Item = (BetterListViewHitTestLocations)0x100;
        internal const BetterListViewHitTestLocations ItemCheckBox = (BetterListViewHitTestLocations)0x200;
        internal const BetterListViewHitTestLocations ItemExpandButton = (BetterListViewHitTestLocations)0x400;
        internal const BetterListViewHitTestLocations SubItemCheckBox = (BetterListViewHitTestLocations)0x1000;
        internal const BetterListViewHitTestLocations ColumnHeader = (BetterListViewHitTestLocations)0x2000;

        internal BetterListViewHitTestInfo() {
        }

        /// <summary>The parts hit; Nowhere when the point is on no element.</summary>
        public BetterListViewHitTestLocations Locations { get; internal set; }

        /// <summary>The group whose header (or one of whose items) is hit.</summary>
        public BetterListViewGroup Group { get; internal set; }

        /// <summary>The item that a click there selects (a combined parent for its children).</summary>
        public BetterListViewItem ItemSelection { get; internal set; }

        /// <summary>The item drawn at the point.</summary>
        internal BetterListViewItem ItemDisplay { get; set; }

        internal BetterListViewSubItem SubItem { get; set; }

        /// <summary>Column index of the hit cell (0 outside Details view); -1 when no cell.</summary>
        internal int ColumnIndex { get; set; }

        internal BetterListViewColumnHeader ColumnHeaderHit { get; set; }
    }

    /// <summary>Drawing helpers.</summary>
    public static class Painter {

        /// <summary>The room an image border of the given type and thickness takes on each side.</summary>
        public static Padding GetBorderPadding(ImageBorderType imageBorderType, int thickness) {
            if (imageBorderType == ImageBorderType.None || thickness <= 0) return Padding.Empty;
            // The glow shadow spreads one pixel further to the right and bottom.
            if (imageBorderType == ImageBorderType.GlowShadow) return new Padding(thickness, thickness, thickness + 1, thickness + 1);
            return new Padding(thickness);
        }
    }
}
