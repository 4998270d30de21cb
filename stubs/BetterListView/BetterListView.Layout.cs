// Part of the stand-in for the list view library that the samples call: update batching, the
// layout of every view (column headers, group headers, items), the scroll bars (List view's
// columns and Details view's header columns horizontally, rows and cells vertically), and hit
// testing on the same layout that is painted.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView {

    public partial class BetterListView {

        private const int BorderSize = 1;
        private const int CheckBoxSize = 13;
        private const int ExpandButtonSlot = 16;
        private const int DefaultIndent = 16;
        private const int Gap = 3;
        private const int HeaderPadding = 4;

        // One Graphics for measuring text, usable before the control has a handle.
        private static readonly Graphics measureGraphics = Graphics.FromImage(new Bitmap(1, 1));

        private int updateLevel;
        private bool layoutDirty = true;
        private bool optimizedInvalidation = true;
        private readonly BetterListViewInvalidationInfo invalidationInfo = new BetterListViewInvalidationInfo();

        private HScrollBar horizontalScrollBar;
        private VScrollBar verticalScrollBar;
        private bool scrollBarUpdating;
        private Point scrollOffset;    // how far the content is scrolled right and down
        private Size contentSize;      // List view's columns or Details view's header columns wide, the rows and cells high
        private Rectangle innerRectangle;
        private Rectangle itemsRectangle;
        private int headerHeight;
        private bool headerVisible;
        private bool nothingToShow;
        private BetterListViewGroup defaultGroup;

        // The layout: elements in display order with their bounds (client coordinates, scrolled).
        private readonly List<BetterListViewColumnHeader> layoutColumns = new List<BetterListViewColumnHeader>();
        private readonly Dictionary<BetterListViewColumnHeader, BetterListViewColumnHeaderBounds> columnBounds = new Dictionary<BetterListViewColumnHeader, BetterListViewColumnHeaderBounds>(new ReferenceComparer<BetterListViewColumnHeader>());
        private readonly List<BetterListViewGroup> layoutGroups = new List<BetterListViewGroup>();
        private readonly Dictionary<BetterListViewGroup, BetterListViewGroupBounds> groupBounds = new Dictionary<BetterListViewGroup, BetterListViewGroupBounds>(new ReferenceComparer<BetterListViewGroup>());
        private readonly List<BetterListViewItem> layoutItems = new List<BetterListViewItem>();
        private readonly Dictionary<BetterListViewItem, BetterListViewItemBounds> itemBounds = new Dictionary<BetterListViewItem, BetterListViewItemBounds>(new ReferenceComparer<BetterListViewItem>());
        private readonly Dictionary<BetterListViewItem, BetterListViewGroup> itemGroups = new Dictionary<BetterListViewItem, BetterListViewGroup>(new ReferenceComparer<BetterListViewItem>());

        /// <summary>Starts a batch of changes: layout and repaint wait for the matching EndUpdate.</summary>
        public void BeginUpdate() {
            this.updateLevel++;
        }

        /// <summary>Ends a batch of changes; the outermost call lays out and repaints once.</summary>
        public void EndUpdate() {
            EndUpdate(false);
        }

        /// <summary>
        /// Ends a batch of changes. The flag is accepted as the callers pass it; the outermost call
        /// lays out and repaints either way.
        /// </summary>
        public void EndUpdate(bool suppressRefresh) {
            if (this.updateLevel == 0) return;
            this.updateLevel--;
            if (this.updateLevel == 0) {
                this.layoutDirty = true;
                Invalidate();
            }
        }

        /// <summary>False: InvalidationInfo.Region is always empty, i.e. every repaint covers the whole inner client area.</summary>
        public bool OptimizedInvalidation {
            get { return this.optimizedInvalidation; }
            set {
                this.optimizedInvalidation = value;
                Invalidate();
            }
        }

        /// <summary>The client area less the border and the scroll bar.</summary>
        protected Rectangle ClientRectangleInner {
            get {
                EnsureLayout();
                return this.innerRectangle;
            }
        }

        /// <summary>What the current repaint covers.</summary>
        protected BetterListViewInvalidationInfo InvalidationInfo {
            get { return this.invalidationInfo; }
        }

        /// <summary>The item at a point in client coordinates (a combined parent for its children), or null.</summary>
        public BetterListViewItem GetItemAt(Point point) {
            return HitTest(point).ItemSelection;
        }

        /// <summary>The sub-item (cell) at a point in client coordinates, or null.</summary>
        public BetterListViewSubItem GetSubItemAt(Point point) {
            return HitTest(point).SubItem;
        }

        /// <summary>What lies under the mouse cursor.</summary>
        public BetterListViewHitTestInfo HitTest() {
            return HitTest(PointToClient(Control.MousePosition));
        }

        /// <summary>Marks the layout out of date and repaints (at the outermost EndUpdate when inside an update).</summary>
        internal void RefreshView() {
            this.layoutDirty = true;
            if (this.updateLevel == 0) Invalidate();
        }

        internal BetterListViewItemBounds GetBounds(BetterListViewItem item) {
            EnsureLayout();
            BetterListViewItemBounds bounds;
            return item != null && this.itemBounds.TryGetValue(item, out bounds) ? bounds : null;
        }

        internal BetterListViewGroupBounds GetBounds(BetterListViewGroup group) {
            EnsureLayout();
            BetterListViewGroupBounds bounds;
            return group != null && this.groupBounds.TryGetValue(group, out bounds) ? bounds : null;
        }

        internal BetterListViewColumnHeaderBounds GetBounds(BetterListViewColumnHeader column) {
            EnsureLayout();
            BetterListViewColumnHeaderBounds bounds;
            return column != null && this.columnBounds.TryGetValue(column, out bounds) ? bounds : null;
        }

        /// <summary>What lies at a point in client coordinates.</summary>
        internal BetterListViewHitTestInfo HitTest(Point point) {
            EnsureLayout();
            BetterListViewHitTestInfo info = new BetterListViewHitTestInfo();
            info.ColumnIndex = -1;
            if (this.headerVisible && point.Y >= this.innerRectangle.Top && point.Y < this.itemsRectangle.Top) {
                foreach (BetterListViewColumnHeader column in this.layoutColumns) {
                    if (this.columnBounds[column].BoundsOuter.Contains(point)) {
                        info.ColumnHeaderHit = column;
                        info.ColumnIndex = column.Index;
                        info.Locations = BetterListViewHitTestInfo.ColumnHeader;
                    }
                }
                return info;
            }
            if (!this.itemsRectangle.Contains(point)) return info;
            foreach (BetterListViewGroup group in this.layoutGroups) {
                BetterListViewGroupBounds bounds = this.groupBounds[group];
                if (!bounds.BoundsOuter.Contains(point)) continue;
                info.Group = group;
                info.Locations = BetterListViewHitTestLocations.Group;
                if (bounds.BoundsExpandButton.Contains(point)) info.Locations |= BetterListViewHitTestLocations.GroupExpandButton;
                return info;
            }
            foreach (BetterListViewItem item in this.layoutItems) {
                BetterListViewItemBounds bounds = this.itemBounds[item];
                if (!bounds.BoundsOuter.Contains(point)) continue;
                info.ItemDisplay = item;
                BetterListViewItem selectionItem = item;
                while (selectionItem.ParentItem != null && !selectionItem.ParentItem.AllowSelectChildItems) selectionItem = selectionItem.ParentItem;
                info.ItemSelection = selectionItem;
                this.itemGroups.TryGetValue(item, out BetterListViewGroup itemGroup);
                info.Group = itemGroup;
                info.Locations = BetterListViewHitTestInfo.Item;
                if (bounds.BoundsExpandButton.Contains(point)) info.Locations |= BetterListViewHitTestInfo.ItemExpandButton;
                if (bounds.BoundsCheckBox.Contains(point)) info.Locations |= BetterListViewHitTestInfo.ItemCheckBox;
                for (int index = 0; index < bounds.SubItemBounds.Count; index++) {
                    BetterListViewSubItemBounds subItemBounds = bounds.SubItemBounds[index];
                    if (!subItemBounds.BoundsOuter.Contains(point)) continue;
                    // In Tiles view the extra entries are text lines of the one cell.
                    int column = View == BetterListViewView.Details ? index : 0;
                    info.ColumnIndex = column;
                    info.SubItem = column < item.SubItems.Count ? item.SubItems[column] : null;
                    if (column > 0 && subItemBounds.BoundsCheckBox.Contains(point)) info.Locations |= BetterListViewHitTestInfo.SubItemCheckBox;
                    break;
                }
                return info;
            }
            return info;
        }

        protected override void OnResize(EventArgs e) {
            base.OnResize(e);
            this.layoutDirty = true;
            Invalidate();
        }

        protected override void OnGotFocus(EventArgs e) {
            base.OnGotFocus(e);
            Invalidate();
        }

        protected override void OnLostFocus(EventArgs e) {
            base.OnLostFocus(e);
            Invalidate();
        }

        protected override void OnMouseWheel(MouseEventArgs e) {
            base.OnMouseWheel(e);
            // Ctrl+wheel belongs to the samples (zoom); the plain wheel scrolls three lines (List view: sideways).
            if (Control.ModifierKeys == Keys.Control) return;
            EnsureLayout();
            int step = Math.Sign(e.Delta) * Math.Max(Font.Height + 4, 16) * SystemInformation.MouseWheelScrollLines;
            SetScrollOffset(View == BetterListViewView.List ? new Point(this.scrollOffset.X - step, 0) : new Point(this.scrollOffset.X, this.scrollOffset.Y - step));
        }

        private void EnsureLayout() {
            if (this.layoutDirty) PerformListLayout();
        }

        // The offset kept within the content: from none to the content's length less the view's.
        private Point ClampScrollOffset(Point value) {
            return new Point(Math.Max(0, Math.Min(value.X, this.contentSize.Width - this.itemsRectangle.Width)), Math.Max(0, Math.Min(value.Y, this.contentSize.Height - this.itemsRectangle.Height)));
        }

        private void SetScrollOffset(Point value) {
            value = ClampScrollOffset(value);
            if (value == this.scrollOffset) return;
            OffsetLayout(this.scrollOffset.X - value.X, this.scrollOffset.Y - value.Y);
            this.scrollOffset = value;
            this.scrollBarUpdating = true;
            if (this.horizontalScrollBar != null) this.horizontalScrollBar.Value = value.X;
            if (this.verticalScrollBar != null) this.verticalScrollBar.Value = value.Y;
            this.scrollBarUpdating = false;
            Invalidate();
            EditorFollowScroll();
        }

        private void ScrollBarValueChanged(object sender, EventArgs e) {
            if (this.scrollBarUpdating) return;
            ScrollBar bar = (ScrollBar)sender;
            SetScrollOffset(bar is HScrollBar ? new Point(bar.Value, this.scrollOffset.Y) : new Point(this.scrollOffset.X, bar.Value));
        }

        // Moves the items, the groups (sideways only in List view, where they stand side by side)
        // and the column headers (sideways only, not in List view).
        private void OffsetLayout(int dx, int dy) {
            bool list = View == BetterListViewView.List;
            foreach (BetterListViewColumnHeaderBounds bounds in this.columnBounds.Values) bounds.Offset(list ? 0 : dx, 0);
            foreach (BetterListViewGroupBounds bounds in this.groupBounds.Values) bounds.Offset(list ? dx : 0, dy);
            foreach (BetterListViewItemBounds bounds in this.itemBounds.Values) bounds.Offset(dx, dy);
        }

        private void UpdateScrollBars(bool horizontal, bool vertical) {
            this.scrollBarUpdating = true;
            Rectangle client = ClientRectangle;
            int width = vertical ? SystemInformation.VerticalScrollBarWidth : 0;
            int height = horizontal ? SystemInformation.HorizontalScrollBarHeight : 0;
            this.horizontalScrollBar = UpdateScrollBar(this.horizontalScrollBar, horizontal, new Rectangle(client.Left + BorderSize, client.Bottom - BorderSize - height, Math.Max(0, client.Width - 2 * BorderSize - width), height), this.contentSize.Width, this.itemsRectangle.Width, this.scrollOffset.X);
            this.verticalScrollBar = UpdateScrollBar(this.verticalScrollBar, vertical, new Rectangle(client.Right - BorderSize - width, client.Top + BorderSize, width, Math.Max(0, client.Height - 2 * BorderSize - height)), this.contentSize.Height, this.itemsRectangle.Height, this.scrollOffset.Y);
            this.scrollBarUpdating = false;
        }

        private T UpdateScrollBar<T>(T scrollBar, bool shown, Rectangle bounds, int contentLength, int viewLength, int value) where T : ScrollBar, new() {
            if (scrollBar == null) {
                if (!shown) return null;
                scrollBar = new T();
                scrollBar.TabStop = false;
                scrollBar.ValueChanged += ScrollBarValueChanged;
                Controls.Add(scrollBar);
            }
            scrollBar.Bounds = bounds;
            if (shown) {
                scrollBar.Value = 0;
                scrollBar.Minimum = 0;
                scrollBar.Maximum = Math.Max(0, contentLength - 1);
                scrollBar.LargeChange = Math.Max(1, viewLength);
                scrollBar.SmallChange = Math.Max(1, Font.Height + 4);
                scrollBar.Value = value;
            }
            scrollBar.Visible = shown;
            return scrollBar;
        }

        // Lays out every element; again with a scroll bar for each direction the content overflows.
        private void PerformListLayout() {
            this.layoutDirty = false;
            Rectangle client = ClientRectangle;
            Rectangle bordered = new Rectangle(client.Left + BorderSize, client.Top + BorderSize, Math.Max(0, client.Width - 2 * BorderSize), Math.Max(0, client.Height - 2 * BorderSize));
            bool horizontal = false;
            bool vertical = false;
            for (int pass = 0; pass < 3; pass++) {
                Rectangle inner = bordered;
                if (horizontal) inner.Height = Math.Max(0, inner.Height - SystemInformation.HorizontalScrollBarHeight);
                if (vertical) inner.Width = Math.Max(0, inner.Width - SystemInformation.VerticalScrollBarWidth);
                BuildLayout(inner);
                bool overflowsWidth = this.contentSize.Width > this.itemsRectangle.Width;
                bool overflowsHeight = this.contentSize.Height > this.itemsRectangle.Height;
                if (overflowsWidth == horizontal && overflowsHeight == vertical) break;
                horizontal |= overflowsWidth;
                vertical |= overflowsHeight;
            }
            // Keep the scroll position within the new content, then move everything by it.
            this.scrollOffset = ClampScrollOffset(this.scrollOffset);
            if (this.scrollOffset != Point.Empty) OffsetLayout(-this.scrollOffset.X, -this.scrollOffset.Y);
            UpdateScrollBars(horizontal, vertical);
        }

        // One group of items as laid out: its header (none for the plain list) and its top-level items.
        private sealed class Section {
            public BetterListViewGroup Group;
            public bool ShowHeader;
            public readonly List<BetterListViewItem> Items = new List<BetterListViewItem>();
        }

        private void BuildLayout(Rectangle inner) {
            this.layoutColumns.Clear();
            this.columnBounds.Clear();
            this.layoutGroups.Clear();
            this.groupBounds.Clear();
            this.layoutItems.Clear();
            this.itemBounds.Clear();
            this.itemGroups.Clear();
            this.innerRectangle = inner;
            BetterListViewView view = View;

            // Column headers (see BetterListViewColumnHeaderDisplayMode).
            this.headerVisible = ColumnsDisplayMode == BetterListViewColumnHeaderDisplayMode.ShowDetails ? view == BetterListViewView.Details : Columns.Count > 0;
            this.headerHeight = 0;
            if (this.headerVisible) {
                int textHeight = 0;
                foreach (BetterListViewColumnHeader column in Columns) {
                    int lines = ColumnTextLines(column);
                    int width = column.Width - 2 * HeaderPadding - (column.Image != null ? column.Image.Width + Gap : 0);
                    textHeight = Math.Max(textHeight, Math.Min(TextLines(column.Text, column.Font, lines > 1 ? width : 0), lines) * MeasureLineHeight(column.Font));
                }
                if (Columns.Count == 0) textHeight = FontColumns.Height;
                textHeight = Math.Max(textHeight, LayoutColumns.MinimumTextHeight);
                this.headerHeight = textHeight + 2 * HeaderPadding;
                int x = inner.Left;
                foreach (BetterListViewColumnHeader column in Columns) {
                    if (!column.Visible) continue;
                    int width = Math.Max(0, column.Width);
                    BetterListViewColumnHeaderBounds bounds = new BetterListViewColumnHeaderBounds();
                    bounds.BoundsOuter = new Rectangle(x, inner.Top, width, this.headerHeight);
                    Rectangle content = new Rectangle(x + HeaderPadding, inner.Top + HeaderPadding, Math.Max(0, width - 2 * HeaderPadding), textHeight);
                    if (column.Image != null) {
                        Size imageSize = FitSize(column.Image.Size, new Size(content.Height, content.Height));
                        bool right = column.AlignHorizontalImage == BetterListViewImageAlignmentHorizontal.Right;
                        int imageLeft = right ? content.Right - imageSize.Width : content.Left;
                        bounds.BoundsImage = new Rectangle(imageLeft, content.Top + (content.Height - imageSize.Height) / 2, imageSize.Width, imageSize.Height);
                        content = new Rectangle(right ? content.Left : content.Left + imageSize.Width + Gap, content.Top, Math.Max(0, content.Width - imageSize.Width - Gap), content.Height);
                    }
                    bounds.BoundsText = content;
                    this.layoutColumns.Add(column);
                    this.columnBounds[column] = bounds;
                    x += width;
                }
            }
            this.itemsRectangle = new Rectangle(inner.Left, inner.Top + this.headerHeight, inner.Width, Math.Max(0, inner.Height - this.headerHeight));

            // Sections: the groups in order (ungrouped items first, in the default group), or one plain list.
            List<Section> sections = new List<Section>();
            if (ShowGroups) {
                if (this.defaultGroup == null) {
                    // Ungrouped items show in this group; it is in no Groups collection but
                    // belongs to the list, so expanding or collapsing it repaints the list.
                    this.defaultGroup = new BetterListViewGroup("Default");
                    this.defaultGroup.listView = this;
                }
                Section defaultSection = new Section { Group = this.defaultGroup, ShowHeader = ShowDefaultGroupHeader };
                Dictionary<BetterListViewGroup, Section> byGroup = new Dictionary<BetterListViewGroup, Section>(new ReferenceComparer<BetterListViewGroup>());
                sections.Add(defaultSection);
                foreach (BetterListViewGroup group in Groups) {
                    if (byGroup.ContainsKey(group)) continue;
                    Section section = new Section { Group = group, ShowHeader = true };
                    byGroup[group] = section;
                    sections.Add(section);
                }
                foreach (BetterListViewItem item in Items) {
                    if (!item.Visible) continue;
                    Section section;
                    if (item.Group == null || !byGroup.TryGetValue(item.Group, out section)) section = defaultSection;
                    section.Items.Add(item);
                }
                sections.RemoveAll(section => section.Items.Count == 0 && (section == defaultSection || !ShowEmptyGroups));
            }
            else {
                Section section = new Section();
                foreach (BetterListViewItem item in Items) {
                    if (item.Visible) section.Items.Add(item);
                }
                if (section.Items.Count > 0) sections.Add(section);
            }
            this.nothingToShow = sections.Count == 0;

            // Settings shared by all items of the view.
            LayoutContext context = new LayoutContext(this, view, this.itemsRectangle.Left);
            foreach (Section section in sections) {
                foreach (BetterListViewItem item in section.Items) context.Measure(item, 0);
            }
            context.Finish(this.itemsRectangle.Width);

            int sectionLeft = this.itemsRectangle.Left;
            int y = this.itemsRectangle.Top;
            foreach (Section section in sections) {
                bool expanded = section.Group == null || section.Group.IsExpanded;
                if (view == BetterListViewView.List) {
                    // The sections side by side, each a header over its own columns of items. The
                    // header is laid out first at no width, for its height and where its text
                    // starts, then again at the width of its columns (at least its text's).
                    int itemsTop = y;
                    int right = sectionLeft;
                    if (section.ShowHeader) {
                        itemsTop = LayoutGroup(section.Group, sectionLeft, y, 0);
                        Padding padding = LayoutGroupsCurrent.TextPadding + LayoutGroupsCurrent.ElementInnerPadding;
                        right = this.groupBounds[section.Group].BoundsText.Left + MeasureWidth(section.Group.Header, section.Group.Font) + padding.Right;
                    }
                    if (expanded) right = Math.Max(right, LayoutGrid(context, section, sectionLeft, itemsTop));
                    if (section.ShowHeader) LayoutGroup(section.Group, sectionLeft, y, right - sectionLeft);
                    sectionLeft = right;
                    continue;
                }
                if (section.ShowHeader) y = LayoutGroup(section.Group, sectionLeft, y, this.itemsRectangle.Width);
                if (!expanded) continue;
                if (context.IsRows) {
                    foreach (BetterListViewItem item in section.Items) y = LayoutRows(context, section.Group, item, 0, y);
                }
                else {
                    y = LayoutGrid(context, section, sectionLeft, y);
                }
            }
            this.contentSize = view == BetterListViewView.List ? new Size(sectionLeft - this.itemsRectangle.Left, 0) : new Size(context.ColumnsWidth, y - this.itemsRectangle.Top);
        }

        // Lines a column header may take: a MultiLine header as many as its text needs, others
        // LayoutColumns.MaximumTextLines.
        internal int ColumnTextLines(BetterListViewColumnHeader column) {
            return (column.Style & BetterListViewColumnHeaderStyle.MultiLine) != 0 ? int.MaxValue : Math.Max(1, LayoutColumns.MaximumTextLines);
        }

        // The group header at the given place and width; returns its bottom.
        private int LayoutGroup(BetterListViewGroup group, int left, int top, int width) {
            BetterListViewLayoutGroups layout = LayoutGroupsCurrent;
            Font font = group.Font;
            Image image = group.Image;
            Padding innerPadding = layout.ElementInnerPadding;
            Padding imagePadding = layout.ImagePadding;
            Padding textPadding = layout.TextPadding;
            // The header shows each of its lines.
            int lines = LineCount(group.Header);
            int textHeight = lines == 1 ? font.Height : lines * MeasureLineHeight(font);
            int contentHeight = textHeight + textPadding.Vertical;
            if (image != null) contentHeight = Math.Max(contentHeight, image.Height + imagePadding.Vertical);
            if (ShowGroupExpandButtons) contentHeight = Math.Max(contentHeight, ExpandButtonSlot);
            int height = Math.Max(contentHeight + innerPadding.Vertical, layout.MinimumSize.Height);
            BetterListViewGroupBounds bounds = new BetterListViewGroupBounds();
            bounds.BoundsOuter = new Rectangle(left, top, width, height);
            Rectangle inner = Deflate(bounds.BoundsOuter, innerPadding);
            bounds.BoundsInner = inner;
            bounds.BoundsSelection = inner;
            int middle = inner.Top + inner.Height / 2;
            int x = inner.Left;
            if (ShowGroupExpandButtons) {
                bounds.BoundsExpandButton = new Rectangle(x, middle - ExpandButtonSlot / 2, ExpandButtonSlot, ExpandButtonSlot);
                x += ExpandButtonSlot + Gap;
            }
            if (image != null) {
                Size imageSize = FitSize(image.Size, new Size(image.Width, Math.Max(1, inner.Height - imagePadding.Vertical)));
                bounds.BoundsImage = new Rectangle(x + imagePadding.Left, middle - imageSize.Height / 2, imageSize.Width, imageSize.Height);
                x += imageSize.Width + imagePadding.Horizontal;
            }
            int available = Math.Max(0, inner.Right - x - textPadding.Horizontal);
            int textWidth = Math.Min(available, MeasureWidth(group.Header, font));
            int textLeft = x + textPadding.Left;
            if (group.HeaderAlignmentHorizontal == TextAlignmentHorizontal.Center) textLeft += (available - textWidth) / 2;
            else if (group.HeaderAlignmentHorizontal == TextAlignmentHorizontal.Right) textLeft += available - textWidth;
            bounds.BoundsText = new Rectangle(textLeft, middle - textHeight / 2, textWidth, textHeight);
            if (!this.groupBounds.ContainsKey(group)) this.layoutGroups.Add(group);
            this.groupBounds[group] = bounds;
            return top + height;
        }

        // Details view: one row per item, the expanded children following their parent.
        private int LayoutRows(LayoutContext context, BetterListViewGroup group, BetterListViewItem item, int level, int top) {
            BetterListViewItemBounds bounds = new BetterListViewItemBounds();
            int rowWidth = context.Columns.Count > 0 ? context.ColumnsWidth : this.itemsRectangle.Width;
            int rowHeight = context.RowHeight(item, level, rowWidth);
            Size outerPadding = context.Layout.ElementOuterPadding;
            bounds.BoundsSpacing = new Rectangle(this.itemsRectangle.Left, top, rowWidth, rowHeight + 2 * outerPadding.Height);
            Rectangle outer = new Rectangle(this.itemsRectangle.Left, top + outerPadding.Height, rowWidth, rowHeight);
            bounds.BoundsOuter = outer;
            Rectangle inner = Deflate(outer, context.Layout.ElementInnerPadding);
            bounds.BoundsInner = inner;
            int middle = inner.Top + inner.Height / 2;
            int cellCount = Math.Max(1, context.Columns.Count);
            int selectionLeft = inner.Left;
            int selectionRight = inner.Right;
            for (int index = 0; index < cellCount; index++) {
                Rectangle cell = context.Columns.Count > 0 ? new Rectangle(context.ColumnLefts[index], outer.Top, context.Columns[index].Width, outer.Height) : outer;
                int cellLeft = index == 0 ? inner.Left : cell.Left + context.Layout.ElementInnerPadding.Left;
                int cellRight = cell.Right - context.Layout.ElementInnerPadding.Right;
                if (context.Columns.Count == 0) cellRight = inner.Right;
                BetterListViewSubItem subItem = index < item.SubItems.Count ? item.SubItems[index] : null;
                BetterListViewSubItemBounds subItemBounds = new BetterListViewSubItemBounds();
                subItemBounds.BoundsOuter = cell;
                int x = cellLeft;
                Size imageSlot;
                if (index == 0) {
                    x += level * context.Indent;
                    if (context.Tree) {
                        if (context.HasExpandButton(item)) bounds.BoundsExpandButton = new Rectangle(x, middle - ExpandButtonSlot / 2, ExpandButtonSlot, ExpandButtonSlot);
                        x += ExpandButtonSlot;
                    }
                    x = PlaceCheckBox(context.ItemCheckBox(item), x, middle, rect => bounds.BoundsCheckBox = rect);
                    selectionLeft = x;
                    imageSlot = context.ImageSlot;
                }
                else {
                    x = PlaceCheckBox(subItem != null ? SubItemCheckBox(subItem) : CheckBoxKind.None, x, middle, rect => subItemBounds.BoundsCheckBox = rect);
                    imageSlot = subItem != null && subItem.Image != null ? FitSize(subItem.Image.Size, new Size(subItem.Image.Width, Math.Max(1, inner.Height))) : Size.Empty;
                }
                subItemBounds.BoundsInner = new Rectangle(x, inner.Top, Math.Max(0, cellRight - x), inner.Height);
                int textBottom = inner.Bottom;
                if (imageSlot.Width > 0) {
                    Image image = subItem != null ? subItem.Image : null;
                    Size imageSize = image != null ? FitSize(image.Size, imageSlot) : Size.Empty;
                    // Right-aligned images sit at the end of the cell, the text before them; an
                    // image aligned below the text sits at the bottom of the cell, under it.
                    bool right = subItem != null && subItem.AlignHorizontalImage == BetterListViewImageAlignmentHorizontal.Right;
                    int slotLeft = right ? cellRight - context.ImagePadding.Right - imageSlot.Width : x + context.ImagePadding.Left;
                    if (ImageBelow(subItem)) {
                        subItemBounds.BoundsImage = new Rectangle(slotLeft + (imageSlot.Width - imageSize.Width) / 2, inner.Bottom - context.ImagePadding.Bottom - imageSize.Height, imageSize.Width, imageSize.Height);
                        textBottom = subItemBounds.BoundsImage.Top - context.ImagePadding.Top;
                    }
                    else {
                        subItemBounds.BoundsImage = new Rectangle(slotLeft + (imageSlot.Width - imageSize.Width) / 2, middle - imageSize.Height / 2, imageSize.Width, imageSize.Height);
                        if (right) cellRight = slotLeft - context.ImagePadding.Left;
                        else x += imageSlot.Width + context.ImagePadding.Horizontal;
                    }
                }
                Padding textPadding = context.Layout.TextPadding;
                int textWidth = Math.Max(0, cellRight - x - textPadding.Horizontal);
                subItemBounds.BoundsTextArea = new Rectangle(x + textPadding.Left, inner.Top + textPadding.Top, textWidth, Math.Max(0, textBottom - inner.Top - textPadding.Vertical));
                if (subItem != null) MeasureText(subItemBounds, subItem);
                if (index == 0 && !context.FullRow && subItem != null) {
                    // The selection ends with left-aligned text, else spans the cell.
                    Rectangle text = subItemBounds.BoundsTextArea;
                    int textRight = subItem.AlignHorizontal == TextAlignmentHorizontal.Left ? text.Left + Math.Min(text.Width, MeasureWidth(subItem.DisplayText, subItem.Font)) : cellRight;
                    selectionRight = Math.Min(cellRight, textRight + textPadding.Right);
                }
                bounds.SubItemBounds.Add(subItemBounds);
            }
            bounds.BoundsSelection = new Rectangle(selectionLeft, outer.Top, Math.Max(0, (context.FullRow ? outer.Right : selectionRight) - selectionLeft), outer.Height);
            AddItem(item, group, bounds);
            int y = bounds.BoundsSpacing.Bottom;
            if (item.IsExpanded) {
                foreach (BetterListViewItem child in item.ChildItems) {
                    if (child.Visible) y = LayoutRows(context, group, child, level + 1, y);
                }
                // A parent combined with its children is selected as one block with them.
                if (!item.AllowSelectChildItems) bounds.BoundsSelection = CombinedSelection(item, bounds.BoundsSelection);
            }
            return y;
        }

        // The selection area grown over the rows of the children shown below the item.
        private Rectangle CombinedSelection(BetterListViewItem item, Rectangle selection) {
            foreach (BetterListViewItem child in item.ChildItems) {
                BetterListViewItemBounds childBounds;
                if (!this.itemBounds.TryGetValue(child, out childBounds)) continue;
                if (childBounds.BoundsSelection.Width > 0) selection = Rectangle.Union(selection, childBounds.BoundsSelection);
                selection = CombinedSelection(child, selection);
            }
            return selection;
        }

        // SmallIcon, LargeIcon, Tiles and Thumbnails: equal cells flowing left to right, row by row;
        // List: cells flowing top to bottom, column by column, each column as wide as its widest
        // item. Returns the bottom of the cells (in List view their right edge).
        private int LayoutGrid(LayoutContext context, Section section, int left, int top) {
            Size outerPadding = context.Layout.ElementOuterPadding;
            Size slot = new Size(context.CellSize.Width + 2 * outerPadding.Width, context.CellSize.Height + 2 * outerPadding.Height);
            bool list = context.View == BetterListViewView.List;
            int columns = Math.Max(1, this.itemsRectangle.Width / Math.Max(1, slot.Width));
            int rows = Math.Max(1, (this.itemsRectangle.Bottom - top) / Math.Max(1, slot.Height));
            int columnLeft = left;
            int y = top;
            for (int index = 0; index < section.Items.Count; index++) {
                BetterListViewItem item = section.Items[index];
                if (list && index % rows == 0) {
                    if (index > 0) columnLeft += slot.Width;
                    slot.Width = section.Items.Skip(index).Take(rows).Max(context.ListItemWidth) + 2 * outerPadding.Width;
                }
                Rectangle spacing = list ? new Rectangle(columnLeft, top + (index % rows) * slot.Height, slot.Width, slot.Height) : new Rectangle(left + (index % columns) * slot.Width, top + (index / columns) * slot.Height, slot.Width, slot.Height);
                BetterListViewItemBounds bounds = new BetterListViewItemBounds();
                bounds.BoundsSpacing = spacing;
                bounds.BoundsOuter = new Rectangle(spacing.Left + outerPadding.Width, spacing.Top + outerPadding.Height, slot.Width - 2 * outerPadding.Width, context.CellSize.Height);
                Rectangle inner = Deflate(bounds.BoundsOuter, context.Layout.ElementInnerPadding);
                bounds.BoundsInner = inner;
                BetterListViewSubItemBounds subItemBounds = new BetterListViewSubItemBounds();
                subItemBounds.BoundsOuter = bounds.BoundsOuter;
                MeasureText(subItemBounds, item.SubItems[0]);
                bounds.SubItemBounds.Add(subItemBounds);
                Image image = item.Image;
                Padding imagePadding = context.ImagePadding;
                Padding textPadding = context.Layout.TextPadding;
                Size imageSlot = context.ImageSlot;
                Size imageSize = image != null && imageSlot.Width > 0 ? FitSize(image.Size, imageSlot) : Size.Empty;
                if (context.View == BetterListViewView.SmallIcon || context.View == BetterListViewView.Tiles || list) {
                    // Check box, image, then the text beside them.
                    int middle = inner.Top + inner.Height / 2;
                    int x = PlaceCheckBox(context.ItemCheckBox(item), inner.Left, middle, rect => bounds.BoundsCheckBox = rect);
                    subItemBounds.BoundsInner = new Rectangle(x, inner.Top, Math.Max(0, inner.Right - x), inner.Height);
                    if (imageSlot.Width > 0) {
                        subItemBounds.BoundsImage = new Rectangle(x + imagePadding.Left + (imageSlot.Width - imageSize.Width) / 2, middle - imageSize.Height / 2, imageSize.Width, imageSize.Height);
                        x += imageSlot.Width + imagePadding.Horizontal;
                    }
                    Rectangle text = new Rectangle(x + textPadding.Left, inner.Top + textPadding.Top, Math.Max(0, inner.Right - x - textPadding.Horizontal), Math.Max(0, inner.Height - textPadding.Vertical));
                    if (context.View == BetterListViewView.Tiles) {
                        // The item text, then one line per further sub-item, as many as fit.
                        int lineHeight = context.LineHeight(item.Font);
                        int lines = Math.Max(1, Math.Min(Math.Min(item.SubItems.Count, context.Layout.MaximumTextLines), text.Height / Math.Max(1, lineHeight)));
                        int lineTop = text.Top + (text.Height - lines * lineHeight) / 2;
                        subItemBounds.BoundsTextArea = new Rectangle(text.Left, lineTop, text.Width, lineHeight);
                        for (int line = 1; line < lines; line++) {
                            BetterListViewSubItemBounds lineBounds = new BetterListViewSubItemBounds();
                            lineBounds.BoundsOuter = new Rectangle(text.Left, lineTop + line * lineHeight, text.Width, lineHeight);
                            lineBounds.BoundsInner = lineBounds.BoundsOuter;
                            lineBounds.BoundsTextArea = lineBounds.BoundsOuter;
                            MeasureText(lineBounds, item.SubItems[line]);
                            bounds.SubItemBounds.Add(lineBounds);
                        }
                    }
                    else {
                        subItemBounds.BoundsTextArea = text;
                    }
                    bounds.BoundsSelection = new Rectangle(subItemBounds.BoundsInner.Left, inner.Top, subItemBounds.BoundsInner.Width, inner.Height);
                }
                else {
                    // LargeIcon and Thumbnails: the image centred on top, the text below it.
                    subItemBounds.BoundsInner = inner;
                    int y0 = inner.Top;
                    if (imageSlot.Height > 0) {
                        int slotLeft = inner.Left + (inner.Width - imageSlot.Width) / 2;
                        subItemBounds.BoundsImage = new Rectangle(slotLeft + (imageSlot.Width - imageSize.Width) / 2, y0 + imagePadding.Top + (imageSlot.Height - imageSize.Height) / 2, imageSize.Width, imageSize.Height);
                        y0 += imageSlot.Height + imagePadding.Vertical;
                    }
                    subItemBounds.BoundsTextArea = new Rectangle(inner.Left + textPadding.Left, y0 + textPadding.Top, Math.Max(0, inner.Width - textPadding.Horizontal), Math.Max(0, inner.Bottom - y0 - textPadding.Vertical));
                    PlaceCheckBox(context.ItemCheckBox(item), inner.Left, inner.Top + CheckBoxSize / 2, rect => bounds.BoundsCheckBox = rect);
                    bounds.BoundsSelection = inner;
                }
                AddItem(item, section.Group, bounds);
                y = spacing.Bottom;
            }
            return list ? (section.Items.Count > 0 ? columnLeft + slot.Width : columnLeft) : y;
        }

        // The painted text's place is measured in the text area when it is first asked for.
        private void MeasureText(BetterListViewSubItemBounds subItemBounds, BetterListViewSubItem subItem) {
            subItemBounds.TextMeasure = area => PaintedTextBounds(subItem, area);
        }

        private void AddItem(BetterListViewItem item, BetterListViewGroup group, BetterListViewItemBounds bounds) {
            this.layoutItems.Add(item);
            this.itemBounds[item] = bounds;
            if (group != null && !ReferenceEquals(group, this.defaultGroup)) this.itemGroups[item] = group;
        }

        internal enum CheckBoxKind {
            None,       // no check box, no room
            Space,      // no check box, its room kept
            CheckBox,
            RadioButton
        }

        private static int PlaceCheckBox(CheckBoxKind kind, int x, int middle, Action<Rectangle> setBounds) {
            if (kind == CheckBoxKind.None) return x;
            if (kind != CheckBoxKind.Space) setBounds(new Rectangle(x, middle - CheckBoxSize / 2, CheckBoxSize, CheckBoxSize));
            return x + CheckBoxSize + Gap;
        }

        // The sub-item's image goes below its text (Details view rows).
        private static bool ImageBelow(BetterListViewSubItem subItem) {
            return subItem != null && subItem.Image != null && subItem.AlignVerticalImage == BetterListViewImageAlignmentVertical.Below;
        }

        private static CheckBoxKind SubItemCheckBox(BetterListViewSubItem subItem) {
            if (subItem.Index == 0) return CheckBoxKind.None;
            switch (subItem.CheckBoxAppearance) {
                case BetterListViewCheckBoxAppearance.CheckBox: return CheckBoxKind.CheckBox;
                case BetterListViewCheckBoxAppearance.RadioButton: return CheckBoxKind.RadioButton;
                case BetterListViewCheckBoxAppearance.None: return CheckBoxKind.Space;
                default: return CheckBoxKind.None;
            }
        }

        // What every item of the current view shares, gathered before placing them.
        private sealed class LayoutContext {
            private readonly BetterListView listView;
            private Size nativeImageMaximum;
            private int widestContent;
            private int tallestText;
            private bool anyChildren;
            private int listItemSpace;
            private int listItemMaximum;
            private readonly Dictionary<Font, int> lineHeights = new Dictionary<Font, int>(new ReferenceComparer<Font>());

            public LayoutContext(BetterListView listView, BetterListViewView view, int left) {
                this.listView = listView;
                View = view;
                Layout = listView.LayoutItemsCurrent;
                ImagePadding = Layout.ImagePadding;
                IsRows = view == BetterListViewView.Details;
                FullRow = view == BetterListViewView.Details && listView.FullRowSelect;
                Columns = new List<BetterListViewColumnHeader>();
                ColumnLefts = new List<int>();
                if (view == BetterListViewView.Details) {
                    int x = left;
                    foreach (BetterListViewColumnHeader column in listView.Columns) {
                        if (!column.Visible) continue;
                        Columns.Add(column);
                        ColumnLefts.Add(x);
                        x += Math.Max(0, column.Width);
                    }
                    ColumnsWidth = x - left;
                }
                Indent = listView.Indent >= 0 ? listView.Indent : DefaultIndent;
            }

            public BetterListViewView View { get; private set; }
            public BetterListViewLayoutItems Layout { get; private set; }
            public Padding ImagePadding { get; private set; }
            public bool IsRows { get; private set; }
            public bool FullRow { get; private set; }
            public bool Tree { get; private set; }
            public int Indent { get; private set; }
            public List<BetterListViewColumnHeader> Columns { get; private set; }
            public List<int> ColumnLefts { get; private set; }
            public int ColumnsWidth { get; private set; }
            public Size ImageSlot { get; private set; }
            public Size CellSize { get; private set; }

            // Gathers image sizes and text widths (children too, in Details view).
            public void Measure(BetterListViewItem item, int level) {
                Image image = item.Image;
                if (image != null) {
                    this.nativeImageMaximum = new Size(Math.Max(this.nativeImageMaximum.Width, image.Width), Math.Max(this.nativeImageMaximum.Height, image.Height));
                }
                if (View == BetterListViewView.SmallIcon) {
                    this.widestContent = Math.Max(this.widestContent, MeasureWidth(item.SubItems[0].DisplayText, item.Font));
                }
                if (!IsRows) {
                    this.tallestText = Math.Max(this.tallestText, LineHeight(item.Font));
                }
                if (View != BetterListViewView.Details) return;
                if (item.ChildItems.Count > 0) this.anyChildren = true;
                if (!item.IsExpanded) return;
                foreach (BetterListViewItem child in item.ChildItems) {
                    if (child.Visible) Measure(child, level + 1);
                }
            }

            public void Finish(int availableWidth) {
                Tree = View == BetterListViewView.Details && this.anyChildren && this.listView.ShowItemExpandButtons;
                // The image slot: the configured size when images do not size themselves, else the
                // largest image within the configured maximum (no slot without images).
                BetterListViewImageSize configured = Layout.SubItemImageSizes.Length > 0 ? Layout.SubItemImageSizes[0] : Layout.ImageSize;
                Size maximum = configured != null ? configured.MaximumSize : Size.Empty;
                if (!Layout.AutoSizeImages && configured != null) {
                    ImageSlot = maximum;
                }
                else if (!this.nativeImageMaximum.IsEmpty) {
                    ImageSlot = maximum.Width > 0 && maximum.Height > 0 ? FitSize(this.nativeImageMaximum, maximum) : this.nativeImageMaximum;
                }
                else {
                    ImageSlot = Size.Empty;
                }
                if (IsRows) return;
                int check = this.listView.CheckBoxes != BetterListViewCheckBoxes.Hide ? CheckBoxSize + Gap : 0;
                int textHeight = Math.Max(1, this.tallestText);
                Padding inner = Layout.ElementInnerPadding;
                Padding text = Layout.TextPadding;
                int slotWidth = ImageSlot.Width > 0 ? ImageSlot.Width + ImagePadding.Horizontal : 0;
                int slotHeight = ImageSlot.Height > 0 ? ImageSlot.Height + ImagePadding.Vertical : 0;
                int lines = Math.Max(1, Layout.MaximumTextLines);
                Size needed;
                switch (View) {
                    case BetterListViewView.SmallIcon:
                    case BetterListViewView.List:
                        needed = new Size(check + slotWidth + this.widestContent + text.Horizontal, Math.Max(Math.Max(slotHeight, textHeight + text.Vertical), check));
                        break;
                    case BetterListViewView.Tiles:
                        needed = new Size(check + slotWidth + 8 * textHeight, Math.Max(slotHeight, lines * textHeight + text.Vertical));
                        break;
                    default:
                        needed = new Size(Math.Max(slotWidth, 4 * textHeight), slotHeight + lines * textHeight + text.Vertical);
                        break;
                }
                int width = Math.Max(Layout.ItemWidth, needed.Width + inner.Horizontal);
                int height = Math.Max(Layout.ItemHeight, needed.Height + inner.Vertical);
                int maximumWidth = Math.Max(1, availableWidth - 2 * Layout.ElementOuterPadding.Width);
                CellSize = new Size(Math.Min(width, maximumWidth), height);
                this.listItemSpace = check + slotWidth + text.Horizontal + inner.Horizontal;
                this.listItemMaximum = maximumWidth;
            }

            // List view: an item's cell width, its check box, image and text side by side (the text
            // two pixels wider than measured: a last glyph such as "s" reaches a pixel past it).
            public int ListItemWidth(BetterListViewItem item) {
                return Math.Min(this.listItemMaximum, this.listItemSpace + MeasureWidth(item.SubItems[0].DisplayText, item.Font) + 2);
            }

            // The height DrawString gives a line of the font (a little more than Font.Height).
            public int LineHeight(Font font) {
                int height;
                if (!this.lineHeights.TryGetValue(font, out height)) {
                    height = MeasureLineHeight(font);
                    this.lineHeights[font] = height;
                }
                return height;
            }

            public bool HasExpandButton(BetterListViewItem item) {
                return item.ChildItems.Count > 0 && item.AllowShowExpandButton;
            }

            public CheckBoxKind ItemCheckBox(BetterListViewItem item) {
                if (this.listView.CheckBoxes == BetterListViewCheckBoxes.Hide) return CheckBoxKind.None;
                switch (item.CheckBoxAppearance) {
                    case BetterListViewCheckBoxAppearance.Hide: return CheckBoxKind.None;
                    case BetterListViewCheckBoxAppearance.None: return CheckBoxKind.Space;
                    case BetterListViewCheckBoxAppearance.RadioButton: return CheckBoxKind.RadioButton;
                    default: return CheckBoxKind.CheckBox;
                }
            }

            // Row height: custom, or the tallest of text (lines as the text holds, wrapped to the
            // cell, up to the maximum when rows size to their text: with AutoSizeItemsInDetailsView
            // or an item's own MaximumTextLines; a cell also for its sub-item's own), image and
            // check box, plus the inner padding.
            public int RowHeight(BetterListViewItem item, int level, int rowWidth) {
                if (item.CustomHeight > 0) return item.CustomHeight;
                bool autoSize = this.listView.AutoSizeItemsInDetailsView || item.SubItems[0].HasOwnMaximumTextLines;
                int cells = Math.Max(1, Columns.Count);
                int text = 0;
                int below = 0;
                for (int index = 0; index < cells && index < item.SubItems.Count; index++) {
                    BetterListViewSubItem subItem = item.SubItems[index];
                    int maximumLines = Math.Max(1, subItem.MaximumTextLines);
                    bool fit = autoSize || subItem.HasOwnMaximumTextLines;
                    // Without auto-sizing every Details row holds the layout's number of lines.
                    int lines = fit ? 1 : Math.Max(1, Layout.MaximumTextLines);
                    if (fit && maximumLines > 1) {
                        int width = (Columns.Count > 0 ? Columns[index].Width : rowWidth) - Layout.ElementInnerPadding.Horizontal - Layout.TextPadding.Horizontal;
                        if (index == 0) {
                            width -= level * Indent + (Tree ? ExpandButtonSlot : 0) + (ItemCheckBox(item) != CheckBoxKind.None ? CheckBoxSize + Gap : 0);
                            if (ImageSlot.Width > 0) width -= ImageSlot.Width + ImagePadding.Horizontal;
                        }
                        else {
                            if (SubItemCheckBox(subItem) != CheckBoxKind.None) width -= CheckBoxSize + Gap;
                            if (subItem.Image != null) width -= subItem.Image.Width + ImagePadding.Horizontal;
                        }
                        lines = Math.Min(TextLines(subItem.DisplayText, subItem.Font, subItem.TextWrapping == BetterListViewTextWrapping.None ? 0 : width), maximumLines);
                    }
                    text = Math.Max(text, lines * LineHeight(subItem.Font));
                    // An image below the text adds its height to the text's.
                    if (ImageBelow(subItem)) below = Math.Max(below, lines * LineHeight(subItem.Font) + Layout.TextPadding.Vertical + (index == 0 ? ImageSlot.Height : subItem.Image.Height) + ImagePadding.Vertical);
                }
                int height = Math.Max(text + Layout.TextPadding.Vertical, below);
                if (ImageSlot.Height > 0) height = Math.Max(height, ImageSlot.Height + ImagePadding.Vertical);
                if (this.listView.CheckBoxes != BetterListViewCheckBoxes.Hide) height = Math.Max(height, CheckBoxSize + 2);
                if (Tree) height = Math.Max(height, ExpandButtonSlot);
                return Math.Max(height + Layout.ElementInnerPadding.Vertical, Layout.ItemHeight);
            }
        }

        // Lines the text takes: its own lines, each wrapped to the width (no wrapping for width 0).
        private static int TextLines(string text, Font font, int width) {
            if (string.IsNullOrEmpty(text)) return 1;
            if (width <= 0) return LineCount(text);
            using (StringFormat format = new StringFormat(StringFormat.GenericDefault)) {
                float height = measureGraphics.MeasureString(text, font, width, format).Height;
                return Math.Max(1, (int)Math.Ceiling(height / font.GetHeight(measureGraphics) - 0.1));
            }
        }

        private static int LineCount(string text) {
            if (string.IsNullOrEmpty(text)) return 1;
            int lines = 1;
            foreach (char c in text.TrimEnd('\r', '\n')) {
                if (c == '\n') lines++;
            }
            return lines;
        }

        private static int MeasureLineHeight(Font font) {
            return Math.Max(font.Height, (int)Math.Ceiling(measureGraphics.MeasureString("Ag", font).Height));
        }

        private static int MeasureWidth(string text, Font font) {
            if (string.IsNullOrEmpty(text)) return 0;
            using (StringFormat format = new StringFormat(StringFormat.GenericDefault)) {
                format.FormatFlags |= StringFormatFlags.NoWrap;
                return (int)Math.Ceiling(measureGraphics.MeasureString(text, font, new PointF(0, 0), format).Width);
            }
        }

        // The size shrunk (never enlarged) to fit the bounds, keeping the aspect ratio.
        private static Size FitSize(Size size, Size bounds) {
            if (size.Width <= 0 || size.Height <= 0) return Size.Empty;
            if (size.Width <= bounds.Width && size.Height <= bounds.Height) return size;
            double scale = Math.Min((double)bounds.Width / size.Width, (double)bounds.Height / size.Height);
            return new Size(Math.Max(1, (int)(size.Width * scale)), Math.Max(1, (int)(size.Height * scale)));
        }

        private static Rectangle Deflate(Rectangle rectangle, Padding padding) {
            return new Rectangle(rectangle.Left + padding.Left, rectangle.Top + padding.Top, Math.Max(0, rectangle.Width - padding.Horizontal), Math.Max(0, rectangle.Height - padding.Vertical));
        }

        private sealed class ReferenceComparer<T> : IEqualityComparer<T> where T : class {
            public bool Equals(T x, T y) {
                return ReferenceEquals(x, y);
            }

            public int GetHashCode(T obj) {
                return RuntimeHelpers.GetHashCode(obj);
            }
        }
    }
}
