// Stand-in for the BetterListView library: drag data, element addresses and the insertion mark.
using System.Collections.Generic;
using System.Drawing;

namespace ComponentOwl.BetterListView {

    // What the list puts into the drag data object when items are dragged from it.
    public class BetterListViewItemDragData {
        internal BetterListViewItemDragData(string dragSourceName, string dragSourceID, IEnumerable<BetterListViewItem> items) {
            DragSourceName = dragSourceName;
            DragSourceID = dragSourceID;
            Items = new BetterListViewItemCollection(items);
        }

        // Name of the source control.
        public string DragSourceName { get; private set; }

        // BetterListView.DragSourceID of the source control.
        public string DragSourceID { get; private set; }

        public BetterListViewItemCollection Items { get; private set; }
    }

    // Position of an item (in its parent's items or the list's items) or of a group.
    public class BetterListViewAddress {
        internal BetterListViewAddress(BetterListViewItem item) {
            Item = item;
            Index = item.Index;
        }

        internal BetterListViewAddress(BetterListViewGroup group) {
            Group = group;
            Index = group.Index;
        }

        internal BetterListViewAddress(int index) {
            Index = index;
        }

        public int Index { get; private set; }

        // The item at the address (null for a group or a position after the last item).
        internal BetterListViewItem Item { get; private set; }

        internal BetterListViewGroup Group { get; private set; }
    }

    public class BetterListViewInsertionLocation {
        public BetterListViewInsertionLocation(BetterListViewAddress address, BetterListViewDropPart dropPart, int level, int offset) {
            Address = address;
            DropPart = dropPart;
            Level = level;
            Offset = offset;
        }

        internal BetterListViewAddress Address { get; private set; }

        internal BetterListViewDropPart DropPart { get; private set; }

        // Nesting level the mark is drawn at (-1: that of the element).
        internal int Level { get; private set; }

        // Horizontal offset of the mark in pixels.
        internal int Offset { get; private set; }
    }

    public class BetterListViewInsertionMark {
        public BetterListViewInsertionMark(BetterListViewInsertionLocation location, Color color, bool enabled) {
            Location = location;
            Color = color;
            Enabled = enabled;
        }

        internal BetterListViewInsertionLocation Location { get; private set; }

        // Color.Empty: the default colour.
        internal Color Color { get; private set; }

        internal bool Enabled { get; private set; }
    }
}
