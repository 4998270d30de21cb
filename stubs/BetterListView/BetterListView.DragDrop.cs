// Part of the stand-in for the list view library that the samples call: what the mouse drags.
// - Items: with AllowDrag a drag leaves the list as a Windows Forms drag (DoDragDrop) carrying
//   BetterListViewItemDragData; a list with AllowDrop takes drops: DragDropEffectSetting lets the
//   handler choose the effect, ItemDrop reports a drop on the items (target item, drop part; no
//   item on empty space), the plain DragDrop event follows. Items dragged within their own list
//   are reordered per ItemReorderMode / ItemReorderOptions (ItemReorder reports them first),
//   through the list's own drop handling during a DoDragDrop, else by the mouse alone; hovering a
//   collapsed parent expands it after AutoExpandDelay.
// - Column headers: dragging a header reorders the columns per ColumnReorderMode (ColumnReorder,
//   cancellable, before; ColumnReordered after); dragging a header's right edge resizes the column
//   when AllowResize, within MinimumWidth and MaximumWidth.
// The mouse part is called from BetterListView.Input.cs; the feedback (insertion mark, column drop
// mark) is drawn by BetterListView.Painting.cs.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView {

    public partial class BetterListView {

        private const int ResizeGripWidth = 3;          // pixels on each side of a header's right edge

        private bool mouseDragged;                      // the press became a drag: its release is no click
        private Point dragStart;                        // where the left button went down
        private BetterListViewItem pressedItem;         // an item pressed: a drag may start
        private BetterListViewColumnHeader pressedColumn;   // a header pressed: it may be dragged
        private BetterListViewColumnHeader draggedColumn;
        private int columnDropGap = -1;                 // the dragged column goes before this column (Count: after the last)
        private int columnDragX;
        private BetterListViewColumnHeader resizedColumn;
        private int resizeStartWidth;
        private bool resizeCursorShown;
        private Cursor cursorBeforeResize;
        private ItemDrag itemDrag;                      // items dragged by the mouse alone (no DoDragDrop)
        private BetterListViewInsertionMark dragInsertionMark;
        private Timer autoExpandTimer;
        private BetterListViewItem autoExpandCandidate;
        private readonly List<BetterListViewItem> autoExpandedItems = new List<BetterListViewItem>();

        // The items being dragged within the list and where they would go.
        private sealed class ItemDrag {
            public List<BetterListViewItem> Items;
            public DropTarget Target;
        }

        // Where dragged items would go: before, onto or after an item, into a group (its header),
        // or (Item null, Group null) on the empty space after the items.
        private sealed class DropTarget {
            public BetterListViewItem Item;
            public BetterListViewDropPart Part;
            public BetterListViewGroup Group;
        }

        /// <summary>The data of the last item drag started from this list (what DoDragDrop carries).</summary>
        internal IDataObject DragDataObject { get; private set; }

        /// <summary>The insertion mark shown while items are dragged over the list (else InsertionMark).</summary>
        internal BetterListViewInsertionMark DragInsertionMark {
            get { return this.dragInsertionMark; }
        }

        #region Mouse (called from BetterListView.Input.cs)

        internal void DragMouseDown(MouseEventArgs e, BetterListViewHitTestInfo hit) {
            if (this.itemDrag != null || this.draggedColumn != null) {
                // A drag whose release never came (the mouse was taken away): its marks go.
                SetDragInsertionMark(null);
                Invalidate();
            }
            this.mouseDragged = false;
            this.pressedItem = null;
            this.pressedColumn = null;
            this.draggedColumn = null;
            this.resizedColumn = null;
            this.itemDrag = null;
            if (e.Button != MouseButtons.Left) return;
            this.dragStart = e.Location;
            BetterListViewColumnHeader edge = ResizeGripAt(e.Location);
            if (edge != null) {
                this.resizedColumn = edge;
                this.resizeStartWidth = edge.Width;
                this.mouseDragged = true;
                return;
            }
            if (hit.ColumnHeaderHit != null) {
                if (ColumnReorderMode != BetterListViewColumnReorderMode.Disabled) this.pressedColumn = hit.ColumnHeaderHit;
                return;
            }
            if (hit.ItemSelection != null && (hit.Locations & (BetterListViewHitTestInfo.ItemExpandButton | BetterListViewHitTestInfo.ItemCheckBox | BetterListViewHitTestInfo.SubItemCheckBox)) == 0) {
                this.pressedItem = hit.ItemSelection;
            }
        }

        // True while a drag is going on.
        internal bool DragMouseMove(MouseEventArgs e) {
            if (this.resizedColumn != null) {
                BetterListViewColumnHeader column = this.resizedColumn;
                column.Width = Math.Max(0, Math.Max(column.MinimumWidth, Math.Min(column.MaximumWidth, this.resizeStartWidth + e.X - this.dragStart.X)));
                return true;
            }
            if ((e.Button & MouseButtons.Left) == 0) {
                ShowResizeCursor(ResizeGripAt(e.Location) != null);
                return false;
            }
            if (this.itemDrag != null) {
                UpdateItemDrag(e.Location);
                return true;
            }
            if (this.draggedColumn != null) {
                this.columnDragX = e.X;
                this.columnDropGap = ColumnGapAt(e.X);
                Invalidate();
                return true;
            }
            Size dragSize = SystemInformation.DragSize;
            bool beyond = Math.Abs(e.X - this.dragStart.X) > dragSize.Width / 2 || Math.Abs(e.Y - this.dragStart.Y) > dragSize.Height / 2;
            if (!beyond) return false;
            if (this.pressedColumn != null) {
                this.draggedColumn = this.pressedColumn;
                this.pressedColumn = null;
                this.mouseDragged = true;
                this.columnDragX = e.X;
                this.columnDropGap = ColumnGapAt(e.X);
                Invalidate();
                return true;
            }
            if (this.pressedItem != null) return StartItemDrag(e.Location);
            return false;
        }

        // True when the press was a drag (its release is no click).
        internal bool DragMouseUp(MouseEventArgs e) {
            if (this.itemDrag != null) {
                ItemDrag drag = this.itemDrag;
                UpdateItemDrag(e.Location);
                this.itemDrag = null;
                SetDragInsertionMark(null);
                if (drag.Target != null) PerformReorder(drag.Items, drag.Target);
                EndAutoExpand(drag.Target != null ? drag.Items : null);
            }
            else if (this.draggedColumn != null) {
                FinishColumnDrag();
            }
            this.resizedColumn = null;
            this.pressedItem = null;
            this.pressedColumn = null;
            return this.mouseDragged;
        }

        #endregion

        #region Item drag

        // A pressed item moved beyond the drag size: the selected items (with it) start a drag.
        private bool StartItemDrag(Point location) {
            bool dragOut = AllowDrag && AllowedDragEffects != DragDropEffects.None;
            bool reorder = ItemReorderMode != 0 && !ReadOnly;
            if (!dragOut && !reorder) return false;
            List<BetterListViewItem> items = DragSources(this.pressedItem);
            this.pressedItem = null;
            this.mouseDragged = true;
            DataObject data = new DataObject();
            data.SetData(typeof(BetterListViewItemDragData), new BetterListViewItemDragData(Name, DragSourceID, items));
            DragDataObject = data;
            if (dragOut && (Control.MouseButtons & MouseButtons.Left) != 0) {
                // The system's drag loop (the real mouse button is down): drops, this list's own
                // reorder included, arrive through the drop handlers below. The button's release
                // ends the loop and reaches no mouse-up handler.
                bool allowDrop = AllowDrop;
                if (reorder) AllowDrop = true;   // the list takes its own items back (reorder)
                try {
                    DoDragDrop(data, AllowedDragEffects);
                }
                finally {
                    AllowDrop = allowDrop;
                    SetDragInsertionMark(null);
                    EndAutoExpand(null);
                }
                return true;
            }
            // Input that does not come from a pressed mouse button (sent to the handlers), or no
            // drag out of the list: the items are dragged within the list only.
            if (reorder) {
                this.itemDrag = new ItemDrag { Items = items };
                UpdateItemDrag(location);
            }
            return true;
        }

        private void UpdateItemDrag(Point location) {
            ItemDrag drag = this.itemDrag;
            UpdateAutoExpand(location);
            BetterListViewDragDropEffectSettingEventArgs effectArgs = new BetterListViewDragDropEffectSettingEventArgs(DragDropEffects.Move, true);
            RaiseDragDropEffectSetting(effectArgs);
            drag.Target = effectArgs.Effect != DragDropEffects.None ? ReorderTarget(location, drag.Items) : null;
            SetDragInsertionMark(drag.Target);
        }

        // The selected items when the pressed item is one of them (an item whose ancestor is
        // dragged too goes with it), else the pressed item; in display order.
        private List<BetterListViewItem> DragSources(BetterListViewItem pressed) {
            List<BetterListViewItem> selection = GetSelectedItemList();
            if (!selection.Contains(pressed)) return new List<BetterListViewItem> { pressed };
            return selection.Where(item => !selection.Any(other => !ReferenceEquals(other, item) && IsInSubtree(item, other))).ToList();
        }

        // True when the item is the root or one of its descendants.
        private static bool IsInSubtree(BetterListViewItem item, BetterListViewItem root) {
            for (BetterListViewItem current = item; current != null; current = current.ParentItem) {
                if (ReferenceEquals(current, root)) return true;
            }
            return false;
        }

        // This list's items that the data carries, when it is a reorder (the list reorders its own
        // items); null otherwise.
        private List<BetterListViewItem> OwnDraggedItems(IDataObject data) {
            if (data == null || ItemReorderMode == 0 || ReadOnly || !data.GetDataPresent(typeof(BetterListViewItemDragData))) return null;
            BetterListViewItemDragData dragData = data.GetData(typeof(BetterListViewItemDragData)) as BetterListViewItemDragData;
            if (dragData == null || dragData.DragSourceID != DragSourceID) return null;
            List<BetterListViewItem> items = dragData.Items.Where(item => ReferenceEquals(item.ListView, this)).ToList();
            return items.Count != 0 ? items : null;
        }

        #endregion

        #region Drop target

        protected override void OnDragEnter(DragEventArgs drgevent) {
            base.OnDragEnter(drgevent);
            DragOverList(drgevent, true);
        }

        protected override void OnDragOver(DragEventArgs drgevent) {
            base.OnDragOver(drgevent);
            DragOverList(drgevent, true);
        }

        protected override void OnDragLeave(EventArgs e) {
            base.OnDragLeave(e);
            SetDragInsertionMark(null);
            StopAutoExpandTimer();
        }

        // Works from the event data alone: the effect is chosen again for the drop.
        protected override void OnDragDrop(DragEventArgs drgevent) {
            DropTarget target = DragOverList(drgevent, false);
            SetDragInsertionMark(null);
            List<BetterListViewItem> ownItems = OwnDraggedItems(drgevent.Data);
            if (drgevent.Effect == DragDropEffects.None) {
                EndAutoExpand(null);
                return;
            }
            if (ownItems != null) {
                PerformReorder(ownItems, target);
                EndAutoExpand(ownItems);
            }
            else {
                EndAutoExpand(null);
                EnsureLayout();
                if (this.layoutItems.Count != 0) {
                    RaiseItemDrop(new BetterListViewItemDropEventArgs(drgevent, target != null ? target.Item : null, target != null ? target.Part : BetterListViewDropPart.AfterItem));
                }
            }
            base.OnDragDrop(drgevent);
        }

        // Sets the effect the DragDropEffectSetting handler chooses (a reorder: Move by default;
        // else the first of Move, Copy, Link that the source allows, and only what it allows) and,
        // with feedback, shows where the items would go.
        private DropTarget DragOverList(DragEventArgs e, bool feedback) {
            Point location = PointToClient(new Point(e.X, e.Y));
            List<BetterListViewItem> ownItems = OwnDraggedItems(e.Data);
            bool reorder = ownItems != null;
            DragDropEffects effect = DragDropEffects.None;
            if (reorder) effect = DragDropEffects.Move;
            else if ((e.AllowedEffect & DragDropEffects.Move) != 0) effect = DragDropEffects.Move;
            else if ((e.AllowedEffect & DragDropEffects.Copy) != 0) effect = DragDropEffects.Copy;
            else if ((e.AllowedEffect & DragDropEffects.Link) != 0) effect = DragDropEffects.Link;
            BetterListViewDragDropEffectSettingEventArgs effectArgs = new BetterListViewDragDropEffectSettingEventArgs(effect, reorder);
            RaiseDragDropEffectSetting(effectArgs);
            effect = reorder ? effectArgs.Effect : effectArgs.Effect & e.AllowedEffect;
            DropTarget target = reorder ? ReorderTarget(location, ownItems) : ItemDropTarget(location);
            if (reorder && target == null) effect = DragDropEffects.None;
            e.Effect = effect;
            if (feedback) {
                UpdateAutoExpand(location);
                SetDragInsertionMark(effect != DragDropEffects.None ? target : null);
            }
            return target;
        }

        // A drop from outside: before or after the item under the point (halves), or the empty
        // space after the items; null outside the item area.
        private DropTarget ItemDropTarget(Point location) {
            EnsureLayout();
            if (!this.itemsRectangle.Contains(location)) return null;
            return TargetAt(location, false) ?? new DropTarget();
        }

        // The item (or group header) under the point and the part of it. Rows (Details: the whole
        // width; List) by height, else by width; onto: the middle half is the item itself.
        private DropTarget TargetAt(Point location, bool onto) {
            foreach (BetterListViewGroup group in this.layoutGroups) {
                if (this.groupBounds[group].BoundsOuter.Contains(location)) return new DropTarget { Group = group, Part = BetterListViewDropPart.Item };
            }
            bool rows = View == BetterListViewView.Details || View == BetterListViewView.List;
            foreach (BetterListViewItem item in this.layoutItems) {
                Rectangle slot = this.itemBounds[item].BoundsSpacing;
                if (View == BetterListViewView.Details ? location.Y < slot.Top || location.Y >= slot.Bottom : !slot.Contains(location)) continue;
                double position = rows ? (location.Y - slot.Top) / (double)Math.Max(1, slot.Height) : (location.X - slot.Left) / (double)Math.Max(1, slot.Width);
                BetterListViewDropPart part = position < 0.5 ? BetterListViewDropPart.BeforeItem : BetterListViewDropPart.AfterItem;
                if (onto && position >= 0.25 && position < 0.75) part = BetterListViewDropPart.Item;
                return new DropTarget { Item = item, Part = part };
            }
            return null;
        }

        #endregion

        #region Item reorder

        // Where the dragged items would go within the list, or null where the reorder mode and
        // options do not let them.
        private DropTarget ReorderTarget(Point location, List<BetterListViewItem> items) {
            EnsureLayout();
            if (!this.itemsRectangle.Contains(location) || this.layoutItems.Count == 0) return null;
            BetterListViewItemReorderOptions options = ItemReorderOptions;
            bool betweenOnly = ItemReorderMode == BetterListViewItemReorderMode.BetweenItems || (options & BetterListViewItemReorderOptions.DragBetweenItems) != 0;
            bool onto = !betweenOnly && (options & BetterListViewItemReorderOptions.AllowAddChild) != 0;
            DropTarget target = TargetAt(location, onto);
            if (target == null) {
                // The empty space after the items: after the last one shown.
                target = new DropTarget { Item = this.layoutItems[this.layoutItems.Count - 1], Part = BetterListViewDropPart.AfterItem };
            }
            if (target.Group != null && !ShowGroups) return null;
            if (target.Item != null && target.Part == BetterListViewDropPart.AfterItem && View == BetterListViewView.Details && target.Item.IsExpanded) {
                // Below an expanded parent: before its first child.
                BetterListViewItem child = target.Item.ChildItems.FirstOrDefault(candidate => candidate.Visible);
                if (child != null) target = new DropTarget { Item = child, Part = BetterListViewDropPart.BeforeItem };
            }
            BetterListViewItem parent = target.Group != null ? null : target.Part == BetterListViewDropPart.Item ? target.Item : target.Item.ParentItem;
            int level = parent == null ? 0 : parent.Level + 1;
            BetterListViewGroup group = target.Group != null ? (ReferenceEquals(target.Group, this.defaultGroup) ? null : target.Group) : SectionGroup(target.Item);
            bool keepGroups = ItemReorderMode == BetterListViewItemReorderMode.InGroupsOnly || (options & BetterListViewItemReorderOptions.KeepItemGroups) != 0;
            foreach (BetterListViewItem item in items) {
                // Not into the item itself or its own children.
                if (target.Item != null && IsInSubtree(target.Item, item)) return null;
                if (keepGroups && !ReferenceEquals(SectionGroup(item), group)) return null;
                if ((options & BetterListViewItemReorderOptions.KeepItemHierarchy) != 0 && item.Level != level) return null;
                if ((options & BetterListViewItemReorderOptions.MoveOnlyWithSameParent) != 0 && !ReferenceEquals(item.ParentItem, parent)) return null;
            }
            return target;
        }

        // The group an item shows in (that of its top-level item; null: the default group).
        private BetterListViewGroup SectionGroup(BetterListViewItem item) {
            if (!ShowGroups) return null;
            while (item.ParentItem != null) item = item.ParentItem;
            BetterListViewGroup group = item.Group;
            return group != null && ReferenceEquals(group.ListView, this) && Groups.IndexOf(group) >= 0 ? group : null;
        }

        // Moves the items to the target: ItemReorder reports them and the position first (the
        // target index counts the items before the move); a bound list is reordered by its owner.
        private void PerformReorder(List<BetterListViewItem> items, DropTarget target) {
            if (target == null) return;
            BetterListViewItem parent;
            BetterListViewItemCollection collection;
            int index;
            BetterListViewGroup group = null;
            if (target.Group != null) {
                parent = null;
                collection = Items;
                group = ReferenceEquals(target.Group, this.defaultGroup) ? null : target.Group;
                BetterListViewItem last = Items.InnerList.LastOrDefault(item => ReferenceEquals(SectionGroup(item), group));
                index = last != null ? last.Index + 1 : Items.Count;
            }
            else if (target.Part == BetterListViewDropPart.Item) {
                parent = target.Item;
                collection = parent.ChildItems;
                index = collection.Count;
            }
            else {
                parent = target.Item.ParentItem;
                collection = parent != null ? parent.ChildItems : Items;
                index = target.Item.Index + (target.Part == BetterListViewDropPart.AfterItem ? 1 : 0);
                if (parent == null) group = SectionGroup(target.Item);
            }
            RaiseItemReorder(new BetterListViewItemReorderEventArgs(new BetterListViewItemCollection(items), new BetterListViewAddress(index)));
            if (DataSource != null || items.Any(item => !ReferenceEquals(item.ListView, this))) return;
            BeginUpdate();
            try {
                collection.InsertRange(index, items);
                if (parent == null && ShowGroups) {
                    foreach (BetterListViewItem item in items) item.Group = group;
                }
                if (parent != null) parent.IsExpanded = true;
            }
            finally {
                EndUpdate();
            }
        }

        // Hovering a collapsed item with children expands it after AutoExpandDelay.
        private void UpdateAutoExpand(Point location) {
            BetterListViewItem item = GetItemAt(location);
            if (item == null || item.IsExpanded || item.ChildItems.Count == 0) {
                StopAutoExpandTimer();
                return;
            }
            if (ReferenceEquals(item, this.autoExpandCandidate)) return;
            StopAutoExpandTimer();
            this.autoExpandCandidate = item;
            if (this.autoExpandTimer == null) {
                this.autoExpandTimer = new Timer();
                this.autoExpandTimer.Tick += AutoExpandTimerTick;
            }
            this.autoExpandTimer.Interval = Math.Max(1, AutoExpandDelay);
            this.autoExpandTimer.Start();
        }

        private void AutoExpandTimerTick(object sender, EventArgs e) {
            BetterListViewItem item = this.autoExpandCandidate;
            StopAutoExpandTimer();
            if (item == null || !ReferenceEquals(item.ListView, this) || item.IsExpanded) return;
            item.IsExpanded = true;
            this.autoExpandedItems.Add(item);
        }

        private void StopAutoExpandTimer() {
            if (this.autoExpandTimer != null) this.autoExpandTimer.Stop();
            this.autoExpandCandidate = null;
        }

        // The drag is over: with AutoCollapse the items it expanded collapse again, but for those
        // that the moved items went into.
        private void EndAutoExpand(List<BetterListViewItem> movedItems) {
            StopAutoExpandTimer();
            if ((ItemReorderOptions & BetterListViewItemReorderOptions.AutoCollapse) != 0) {
                foreach (BetterListViewItem item in this.autoExpandedItems) {
                    bool holdsMoved = movedItems != null && movedItems.Any(moved => moved.ParentItem != null && IsInSubtree(moved.ParentItem, item));
                    if (!holdsMoved && ReferenceEquals(item.ListView, this)) item.IsExpanded = false;
                }
            }
            this.autoExpandedItems.Clear();
        }

        private void SetDragInsertionMark(DropTarget target) {
            BetterListViewInsertionMark mark = null;
            if (target != null && (target.Item != null || target.Group != null)) {
                BetterListViewAddress address = target.Group != null ? target.Group.Address : target.Item.Address;
                mark = new BetterListViewInsertionMark(new BetterListViewInsertionLocation(address, target.Part, -1, 0), Color.Empty, true);
            }
            else if (target != null && this.layoutItems.Count != 0) {
                // The empty space after the items.
                mark = new BetterListViewInsertionMark(new BetterListViewInsertionLocation(this.layoutItems[this.layoutItems.Count - 1].Address, BetterListViewDropPart.AfterItem, -1, 0), Color.Empty, true);
            }
            if (mark == null && this.dragInsertionMark == null) return;
            this.dragInsertionMark = mark;
            Invalidate();
        }

        #endregion

        #region Column headers

        // The column whose right edge is at the point of the header, when it may be resized.
        private BetterListViewColumnHeader ResizeGripAt(Point location) {
            EnsureLayout();
            if (!this.headerVisible || location.Y < this.innerRectangle.Top || location.Y >= this.itemsRectangle.Top) return null;
            for (int i = this.layoutColumns.Count - 1; i >= 0; i--) {
                BetterListViewColumnHeader column = this.layoutColumns[i];
                if (Math.Abs(location.X - this.columnBounds[column].BoundsOuter.Right) <= ResizeGripWidth) return column.AllowResize ? column : null;
            }
            return null;
        }

        private void ShowResizeCursor(bool show) {
            if (show == this.resizeCursorShown) return;
            this.resizeCursorShown = show;
            if (show) {
                this.cursorBeforeResize = Cursor;
                Cursor = Cursors.VSplit;
            }
            else {
                Cursor = this.cursorBeforeResize ?? Cursors.Default;
            }
        }

        // The column before which the dragged column would go (Columns.Count: after the last).
        private int ColumnGapAt(int x) {
            foreach (BetterListViewColumnHeader column in this.layoutColumns) {
                Rectangle bounds = this.columnBounds[column].BoundsOuter;
                if (x < bounds.Left + bounds.Width / 2) return column.Index;
            }
            return Columns.Count;
        }

        // The header is dropped: IndexTarget is the column's index after the move. Manual: the
        // events only, the owner moves the columns.
        private void FinishColumnDrag() {
            int source = this.draggedColumn.Index;
            int gap = this.columnDropGap;
            this.draggedColumn = null;
            Invalidate();
            int target = gap > source ? gap - 1 : gap;
            if (source < 0 || gap < 0 || target == source) return;
            BetterListViewColumnReorderEventArgs eventArgs = new BetterListViewColumnReorderEventArgs(source, target);
            RaiseColumnReorder(eventArgs);
            if (eventArgs.Cancel) return;
            if (ColumnReorderMode != BetterListViewColumnReorderMode.Manual) MoveColumn(source, target);
            RaiseColumnReordered(new BetterListViewColumnReorderedEventArgs());
        }

        // Moves a column with its cells (sub-item i stays under column i) and its sort state.
        private void MoveColumn(int source, int target) {
            BeginUpdate();
            try {
                Columns.Move(source, target);
                foreach (BetterListViewItem item in this) item.SubItems.Move(source, target);
                BetterListViewSortList sortList = SortList;
                for (int i = 0; i < sortList.Count; i++) {
                    int column = sortList[i].ColumnIndex;
                    int moved = column == source ? target : column > source && column <= target ? column - 1 : column < source && column >= target ? column + 1 : column;
                    sortList.Set(i, new BetterListViewSortInfo(moved, sortList[i].OrderAscending));
                }
            }
            finally {
                EndUpdate();
            }
        }

        // While a header is dragged: a mark where it would go; Visual mode also shows the header
        // under the mouse.
        internal void DrawColumnDragMark(Graphics graphics) {
            BetterListViewColumnHeader column = this.draggedColumn;
            if (column == null || this.columnDropGap < 0 || this.layoutColumns.Count == 0) return;
            BetterListViewColumnHeaderBounds bounds = GetBounds(column);
            if (bounds == null) return;
            int top = this.innerRectangle.Top;
            if (ColumnReorderMode == BetterListViewColumnReorderMode.Visual) {
                Rectangle ghost = bounds.BoundsOuter;
                ghost.Offset(this.columnDragX - this.dragStart.X, 0);
                using (SolidBrush brush = new SolidBrush(Color.FromArgb(96, SystemColors.Highlight))) graphics.FillRectangle(brush, ghost);
                TextRenderer.DrawText(graphics, column.Text, column.Font, ghost, SystemColors.ControlText, TextFormatFlags.VerticalCenter | TextFormatFlags.HorizontalCenter | TextFormatFlags.EndEllipsis);
            }
            int x = this.columnDropGap < Columns.Count ? this.columnBounds[Columns[this.columnDropGap]].BoundsOuter.Left : this.columnBounds[this.layoutColumns[this.layoutColumns.Count - 1]].BoundsOuter.Right - 1;
            using (Pen pen = new Pen(SystemColors.HotTrack, 2f)) graphics.DrawLine(pen, x, top, x, top + this.headerHeight);
        }

        #endregion
    }
}
