// Part of the stand-in for the list view library that the samples call: accessibility. The
// control's AccessibilityObject has the column headers (under one header row), the groups, the
// items and their cells as a tree of children, each with its name and its bounds on the screen.
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView {

    public partial class BetterListView {

        protected override AccessibleObject CreateAccessibilityInstance() {
            return new ListAccessibleObject(this);
        }

        /// <summary>The row of column headers, as an element of the accessible tree.</summary>
        private sealed class ColumnHeaderRow {
        }

        private readonly ColumnHeaderRow columnHeaderRow = new ColumnHeaderRow();

        /// <summary>The accessible children of an element (null: of the list itself).</summary>
        private List<AccessibleObject> GetAccessibleChildren(AccessibleObject parent, object element) {
            EnsureLayout();
            List<AccessibleObject> children = new List<AccessibleObject>();
            if (element == null) {
                if (VisibleColumns().Count != 0) children.Add(new ElementAccessibleObject(this, parent, this.columnHeaderRow));
                if (ShowGroups) {
                    // Ungrouped items are in the default group, shown as a group when its header is.
                    List<BetterListViewItem> ungrouped = new List<BetterListViewItem>();
                    foreach (BetterListViewItem item in Items) {
                        if (item.Visible && (item.Group == null || !ReferenceEquals(item.Group.ListView, this))) ungrouped.Add(item);
                    }
                    if (ungrouped.Count != 0) {
                        if (ShowDefaultGroupHeader && this.defaultGroup != null) children.Add(new ElementAccessibleObject(this, parent, this.defaultGroup));
                        else AddAccessibleItems(children, parent, ungrouped);
                    }
                    foreach (BetterListViewGroup group in Groups) {
                        if (ShowEmptyGroups || GroupItems(group).Count != 0) children.Add(new ElementAccessibleObject(this, parent, group));
                    }
                }
                else {
                    AddAccessibleItems(children, parent, Items);
                }
            }
            else if (element is ColumnHeaderRow) {
                foreach (BetterListViewColumnHeader column in VisibleColumns()) children.Add(new ElementAccessibleObject(this, parent, column));
            }
            else if (element is BetterListViewGroup) {
                AddAccessibleItems(children, parent, GroupItems((BetterListViewGroup)element));
            }
            else if (element is BetterListViewItem) {
                BetterListViewItem item = (BetterListViewItem)element;
                int cells = VisibleColumns().Count;
                for (int index = 0; index < cells && index < item.SubItems.Count; index++) children.Add(new ElementAccessibleObject(this, parent, item.SubItems[index]));
                AddAccessibleItems(children, parent, item.ChildItems);
            }
            return children;
        }

        private void AddAccessibleItems(List<AccessibleObject> children, AccessibleObject parent, IEnumerable<BetterListViewItem> items) {
            foreach (BetterListViewItem item in items) {
                if (item.Visible) children.Add(new ElementAccessibleObject(this, parent, item));
            }
        }

        private List<BetterListViewColumnHeader> VisibleColumns() {
            List<BetterListViewColumnHeader> columns = new List<BetterListViewColumnHeader>();
            foreach (BetterListViewColumnHeader column in Columns) {
                if (column.Visible) columns.Add(column);
            }
            return columns;
        }

        // The visible top-level items of a group, in list order.
        private List<BetterListViewItem> GroupItems(BetterListViewGroup group) {
            List<BetterListViewItem> items = new List<BetterListViewItem>();
            foreach (BetterListViewItem item in Items) {
                if (item.Visible && ReferenceEquals(item.Group, group)) items.Add(item);
            }
            return items;
        }

        /// <summary>Where an element of the accessible tree is on the screen; empty when not shown.</summary>
        private Rectangle GetAccessibleBounds(object element) {
            if (!IsHandleCreated) return Rectangle.Empty;
            EnsureLayout();
            Rectangle header = this.headerVisible ? new Rectangle(this.innerRectangle.Left, this.innerRectangle.Top, this.innerRectangle.Width, this.headerHeight) : Rectangle.Empty;
            Rectangle bounds = Rectangle.Empty;
            if (element == null) {
                bounds = ClientRectangle;
            }
            else if (element is ColumnHeaderRow) {
                bounds = header;
            }
            else if (element is BetterListViewColumnHeader) {
                BetterListViewColumnHeaderBounds columnHeaderBounds = GetBounds((BetterListViewColumnHeader)element);
                if (columnHeaderBounds != null) bounds = Rectangle.Intersect(columnHeaderBounds.BoundsOuter, header);
            }
            else if (element is BetterListViewGroup) {
                BetterListViewGroupBounds groupBounds = GetBounds((BetterListViewGroup)element);
                if (groupBounds != null) bounds = Rectangle.Intersect(groupBounds.BoundsOuter, this.itemsRectangle);
            }
            else if (element is BetterListViewItem) {
                BetterListViewItemBounds itemBounds = GetBounds((BetterListViewItem)element);
                if (itemBounds != null) bounds = Rectangle.Intersect(itemBounds.BoundsOuter, this.itemsRectangle);
            }
            else if (element is BetterListViewSubItem) {
                BetterListViewSubItem subItem = (BetterListViewSubItem)element;
                BetterListViewItemBounds itemBounds = GetBounds(subItem.Item);
                if (itemBounds != null && subItem.Index < itemBounds.SubItemBounds.Count) bounds = Rectangle.Intersect(itemBounds.SubItemBounds[subItem.Index].BoundsOuter, this.itemsRectangle);
            }
            return bounds.Width > 0 && bounds.Height > 0 ? RectangleToScreen(bounds) : Rectangle.Empty;
        }

        /// <summary>The list as an accessible object: a list whose children are its elements.</summary>
        private sealed class ListAccessibleObject : ControlAccessibleObject {
            private readonly BetterListView listView;

            public ListAccessibleObject(BetterListView listView)
                : base(listView) {
                this.listView = listView;
            }

            public override string Name {
                get {
                    string name = base.Name;
                    return string.IsNullOrEmpty(name) ? "Better ListView" : name;
                }
                set { base.Name = value; }
            }

            public override AccessibleRole Role {
                get { return AccessibleRole.List; }
            }

            public override Rectangle Bounds {
                get { return this.listView.GetAccessibleBounds(null); }
            }

            public override int GetChildCount() {
                return this.listView.GetAccessibleChildren(this, null).Count;
            }

            public override AccessibleObject GetChild(int index) {
                List<AccessibleObject> children = this.listView.GetAccessibleChildren(this, null);
                return index >= 0 && index < children.Count ? children[index] : null;
            }
        }

        /// <summary>A column header row, column header, group, item or cell as an accessible object.</summary>
        private sealed class ElementAccessibleObject : AccessibleObject {
            private readonly BetterListView listView;
            private readonly AccessibleObject parent;
            private readonly object element;

            public ElementAccessibleObject(BetterListView listView, AccessibleObject parent, object element) {
                this.listView = listView;
                this.parent = parent;
                this.element = element;
            }

            public override string Name {
                get {
                    if (this.element is ColumnHeaderRow) return "Column Headers";
                    if (this.element is BetterListViewColumnHeader) return ((BetterListViewColumnHeader)this.element).Text;
                    if (this.element is BetterListViewGroup) return ((BetterListViewGroup)this.element).Header;
                    if (this.element is BetterListViewItem) return ((BetterListViewItem)this.element).SubItems[0].DisplayText;
                    return ((BetterListViewSubItem)this.element).DisplayText;
                }
                set {
                }
            }

            public override AccessibleRole Role {
                get {
                    if (this.element is ColumnHeaderRow) return AccessibleRole.Row;
                    if (this.element is BetterListViewColumnHeader) return AccessibleRole.ColumnHeader;
                    if (this.element is BetterListViewGroup) return AccessibleRole.Grouping;
                    if (this.element is BetterListViewItem) return AccessibleRole.ListItem;
                    return AccessibleRole.Cell;
                }
            }

            public override AccessibleStates State {
                get {
                    AccessibleStates state = AccessibleStates.None;
                    if (Bounds.IsEmpty) state |= AccessibleStates.Invisible | AccessibleStates.Offscreen;
                    BetterListViewGroup group = this.element as BetterListViewGroup;
                    if (group != null) state |= group.IsExpanded ? AccessibleStates.Expanded : AccessibleStates.Collapsed;
                    BetterListViewItem item = this.element as BetterListViewItem;
                    if (item != null) {
                        if (item.Selectable) state |= AccessibleStates.Selectable | AccessibleStates.Focusable;
                        if (item.Selected) state |= AccessibleStates.Selected;
                        if (item.Focused) state |= AccessibleStates.Focused;
                        if (this.listView.CheckBoxes != BetterListViewCheckBoxes.Hide && item.CheckState == CheckState.Checked) state |= AccessibleStates.Checked;
                        if (item.ChildItems.Count != 0) state |= item.IsExpanded ? AccessibleStates.Expanded : AccessibleStates.Collapsed;
                    }
                    return state;
                }
            }

            public override Rectangle Bounds {
                get { return this.listView.GetAccessibleBounds(this.element); }
            }

            public override AccessibleObject Parent {
                get { return this.parent; }
            }

            public override int GetChildCount() {
                return this.listView.GetAccessibleChildren(this, this.element).Count;
            }

            public override AccessibleObject GetChild(int index) {
                List<AccessibleObject> children = this.listView.GetAccessibleChildren(this, this.element);
                return index >= 0 && index < children.Count ? children[index] : null;
            }
        }
    }
}
