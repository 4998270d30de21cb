// Part of the stand-in for the list view library that the samples call: what a user does with the
// mouse and the keyboard (selecting and focusing items and group headers, check boxes, expanding
// items and groups, activation, hot tracking), in the control's own overridable On... methods, so
// subclasses that override them and call the base keep it.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView {

    public partial class BetterListView {

        private BetterListViewItem anchorItem;          // where Shift ranges start
        private BetterListViewGroup focusedGroup;       // a group header holding the focus instead of an item
        private BetterListViewHitTestInfo mouseDownHit;
        private MouseButtons mouseDownButton;
        private BetterListViewItem pendingSelectItem;   // a click on a selected item: the selection shrinks to it on mouse up
        private object hotElement;                      // the item or group header under the mouse

        /// <summary>The group header holding the focus, if it is shown.</summary>
        internal BetterListViewGroup FocusedGroup {
            get {
                EnsureLayout();
                return this.focusedGroup != null && this.groupBounds.ContainsKey(this.focusedGroup) ? this.focusedGroup : null;
            }
        }

        #region Mouse

        protected override void OnMouseDown(MouseEventArgs e) {
            LabelEditMouseDown(e);     // label editing (BetterListView.Editing.cs), before focus and selection change
            if (!Focused && CanFocus) Focus();
            BetterListViewHitTestInfo hit = HitTest(e.Location);
            SortMouseDown(hit, e);     // a column header click sorts on mouse up (BetterListView.cs, Sorting)
            DragMouseDown(e, hit);     // item and column header drags (BetterListView.DragDrop.cs)
            this.mouseDownHit = hit;
            this.mouseDownButton = e.Button;
            this.pendingSelectItem = null;
            Keys modifiers = Control.ModifierKeys;
            if (e.Button == MouseButtons.Left) {
                MouseDownLeft(hit, modifiers);
            }
            else if (e.Button == MouseButtons.Right && hit.ItemSelection != null && hit.ItemSelection.Selectable && !hit.ItemSelection.Selected) {
                // A right click on an unselected item selects it (for its context menu).
                SelectItem(hit.ItemSelection, Keys.None);
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseUp(MouseEventArgs e) {
            bool dragged = DragMouseUp(e);     // ends a drag (BetterListView.DragDrop.cs); its release is no click
            if (dragged) this.pendingSelectItem = null;
            BetterListViewItem item = this.pendingSelectItem;
            this.pendingSelectItem = null;
            if (item != null && ReferenceEquals(GetItemAt(e.Location), item)) {
                SetSelection(new[] { item }, BetterListViewSelectionChangeMode.MouseUp);
            }
            if (!dragged) {
                SortMouseUp(e);
                LabelEditMouseUp(e);
            }
            base.OnMouseUp(e);
        }

        protected override void OnMouseClick(MouseEventArgs e) {
            base.OnMouseClick(e);
            if (Activation != ItemActivation.OneClick || e.Button != MouseButtons.Left) return;
            BetterListViewItem item = ActivationItem();
            if (item != null && ReferenceEquals(GetItemAt(e.Location), item)) RaiseItemActivate(new BetterListViewItemActivateEventArgs(item));
        }

        protected override void OnDoubleClick(EventArgs e) {
            base.OnDoubleClick(e);
            LabelEditDoubleClick();
            if (Activation == ItemActivation.OneClick || this.mouseDownButton != MouseButtons.Left) return;
            BetterListViewItem item = ActivationItem();
            if (item != null) RaiseItemActivate(new BetterListViewItemActivateEventArgs(item));
        }

        protected override void OnMouseMove(MouseEventArgs e) {
            base.OnMouseMove(e);
            if (DragMouseMove(e)) return;      // a drag (BetterListView.DragDrop.cs): no hot tracking
            BetterListViewHitTestInfo hit = HitTest(e.Location);
            SetHotElement(hit.ItemDisplay ?? (object)((hit.Locations & BetterListViewHitTestLocations.Group) != 0 ? hit.Group : null));
        }

        protected override void OnMouseLeave(EventArgs e) {
            base.OnMouseLeave(e);
            SetHotElement(null);
        }

        private void MouseDownLeft(BetterListViewHitTestInfo hit, Keys modifiers) {
            if (hit.ColumnHeaderHit != null) return;   // headers: sorting (on mouse up)
            if ((hit.Locations & BetterListViewHitTestLocations.GroupExpandButton) != 0) {
                hit.Group.IsExpanded = !hit.Group.IsExpanded;
                return;
            }
            if ((hit.Locations & BetterListViewHitTestLocations.Group) != 0) {
                ClickGroupHeader(hit.Group, modifiers);
                return;
            }
            BetterListViewItem item = hit.ItemDisplay;
            if (item == null) {
                // A click on empty space clears the selection.
                if ((modifiers & (Keys.Control | Keys.Shift)) == 0) SetSelection(new BetterListViewItem[0], BetterListViewSelectionChangeMode.MouseUp);
                return;
            }
            if ((hit.Locations & BetterListViewHitTestInfo.ItemExpandButton) != 0) {
                item.IsExpanded = !item.IsExpanded;
                return;
            }
            if ((hit.Locations & BetterListViewHitTestInfo.ItemCheckBox) != 0) {
                ToggleCheckState(item);
                return;
            }
            if ((hit.Locations & BetterListViewHitTestInfo.SubItemCheckBox) != 0) {
                ToggleSubItemCheck(hit.SubItem);
                return;
            }
            BetterListViewItem selectionItem = hit.ItemSelection;
            if (selectionItem == null || !selectionItem.Selectable) return;
            if ((modifiers & (Keys.Control | Keys.Shift)) == 0 && selectionItem.Selected && GetSelectedItemList().Count > 1) {
                // A press on one of several selected items keeps them (they may be dragged away);
                // the selection shrinks to the item when the button goes up.
                this.pendingSelectItem = selectionItem;
                this.anchorItem = selectionItem;
                FocusItem(selectionItem);
                return;
            }
            SelectItem(selectionItem, modifiers);
        }

        // Selects an item as a click does: alone, toggled with Ctrl, a range from the anchor with Shift.
        private void SelectItem(BetterListViewItem item, Keys modifiers) {
            bool control = (modifiers & Keys.Control) != 0 && MultiSelect;
            bool shift = (modifiers & Keys.Shift) != 0 && MultiSelect;
            if (shift) {
                List<BetterListViewItem> range = ItemRange(this.anchorItem, item);
                if (control) range.InsertRange(0, GetSelectedItemList());
                SetSelection(range, BetterListViewSelectionChangeMode.MouseUp);
            }
            else {
                if (control) SetItemSelected(item, !item.Selected, BetterListViewSelectionChangeMode.MouseUp);
                else SetSelection(new[] { item }, BetterListViewSelectionChangeMode.MouseUp);
                this.anchorItem = item;
            }
            FocusItem(item);
        }

        // A click on a group header focuses it and selects its items, as GroupHeaderBehavior allows.
        private void ClickGroupHeader(BetterListViewGroup group, Keys modifiers) {
            BetterListViewGroupHeaderBehavior behavior = GroupHeaderBehavior;
            if ((behavior & BetterListViewGroupHeaderBehavior.MouseSelectable) != 0) {
                List<BetterListViewItem> items = ItemsOfGroup(group);
                if ((modifiers & Keys.Control) != 0 && MultiSelect) items.InsertRange(0, GetSelectedItemList());
                SetSelection(items, BetterListViewSelectionChangeMode.MouseUp);
            }
            if ((behavior & BetterListViewGroupHeaderBehavior.MouseFocusable) != 0) FocusGroup(group);
        }

        // The item a click or double click activates: hit on its body (not on a button or check box).
        private BetterListViewItem ActivationItem() {
            BetterListViewHitTestInfo hit = this.mouseDownHit;
            if (hit == null || hit.ItemSelection == null) return null;
            if ((hit.Locations & (BetterListViewHitTestInfo.ItemExpandButton | BetterListViewHitTestInfo.ItemCheckBox | BetterListViewHitTestInfo.SubItemCheckBox)) != 0) return null;
            return ReferenceEquals(hit.ItemSelection.listView, this) ? hit.ItemSelection : null;
        }

        private void SetHotElement(object element) {
            if (ReferenceEquals(this.hotElement, element)) return;
            this.hotElement = element;
            Invalidate();
        }

        #endregion

        #region Keyboard

        protected override bool IsInputKey(Keys keyData) {
            switch (keyData & Keys.KeyCode) {
                case Keys.Up:
                case Keys.Down:
                case Keys.Left:
                case Keys.Right:
                case Keys.PageUp:
                case Keys.PageDown:
                case Keys.Home:
                case Keys.End:
                    return true;
            }
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e) {
            base.OnKeyDown(e);
            if (e.Handled) return;
            if (LabelEditKeyDown(e)) {     // F2 (BetterListView.Editing.cs)
                e.Handled = true;
                return;
            }
            switch (e.KeyCode) {
                case Keys.Up:
                case Keys.Down:
                    MoveVertically(e.KeyCode == Keys.Down, e.Shift, e.Control);
                    break;
                case Keys.PageUp:
                case Keys.PageDown:
                    MovePage(e.KeyCode == Keys.PageDown, e.Shift, e.Control);
                    break;
                case Keys.Home:
                case Keys.End:
                    List<Target> items = GetTargets(false);
                    if (items.Count != 0) MoveTo(e.KeyCode == Keys.Home ? items[0] : items[items.Count - 1], e.Shift, e.Control);
                    break;
                case Keys.Left:
                case Keys.Right:
                    MoveHorizontally(e.KeyCode == Keys.Right, e.Shift, e.Control);
                    break;
                case Keys.Space:
                    if (FocusedItem != null && HasCheckBox(FocusedItem)) ToggleCheckState(FocusedItem);
                    break;
                case Keys.Enter:
                    if (FocusedItem != null) RaiseItemActivate(new BetterListViewItemActivateEventArgs(FocusedItem));
                    break;
                case Keys.A:
                    if (!e.Control || !MultiSelect) return;
                    SetSelection(GetTargets(false).Select(target => target.Item), BetterListViewSelectionChangeMode.KeyBoard);
                    break;
                default:
                    return;
            }
            e.Handled = true;
        }

        // An element that the keyboard moves the focus to: a selectable item or a group header.
        private sealed class Target {
            public BetterListViewItem Item;
            public BetterListViewGroup Group;
            public Rectangle Bounds;
        }

        // The items (and, with headers, the focusable group headers) in display order (List view:
        // column by column).
        private List<Target> GetTargets(bool headers) {
            EnsureLayout();
            List<Target> targets = new List<Target>();
            if (headers && (GroupHeaderBehavior & BetterListViewGroupHeaderBehavior.KeyboardFocusable) != 0) {
                foreach (BetterListViewGroup group in this.layoutGroups) targets.Add(new Target { Group = group, Bounds = this.groupBounds[group].BoundsOuter });
            }
            HashSet<BetterListViewItem> added = new HashSet<BetterListViewItem>(new ReferenceComparer<BetterListViewItem>());
            foreach (BetterListViewItem item in this.layoutItems) {
                BetterListViewItem selectionItem = SelectionItem(item);
                if (selectionItem.Selectable && added.Add(selectionItem)) targets.Add(new Target { Item = selectionItem, Bounds = this.itemBounds[item].BoundsOuter });
            }
            if (View == BetterListViewView.List) return targets.OrderBy(target => target.Bounds.Left).ThenBy(target => target.Bounds.Top).ToList();
            return targets.OrderBy(target => target.Bounds.Top).ThenBy(target => target.Bounds.Left).ToList();
        }

        // Position of the focused element (else of the first selected item) in the targets, -1 when
        // it is not among them.
        private int IndexOfFocus(List<Target> targets) {
            BetterListViewGroup group = FocusedGroup;
            BetterListViewItem item = FocusedItem ?? GetSelectedItemList().FirstOrDefault();
            if (item != null) item = SelectionItem(item);
            return targets.FindIndex(target => group != null ? ReferenceEquals(target.Group, group) : item != null && ReferenceEquals(target.Item, item));
        }

        // Up/Down: the nearest element in the row above or below (List view: the previous or next
        // one); with CircularSelection the last item wraps to the first and back.
        private void MoveVertically(bool down, bool shift, bool control) {
            List<Target> targets = GetTargets(true);
            if (targets.Count == 0) return;
            int index = IndexOfFocus(targets);
            Target next = null;
            if (index < 0) {
                next = targets.FirstOrDefault(target => target.Item != null);
            }
            else if (targets[index].Group != null || View == BetterListViewView.List) {
                int step = index + (down ? 1 : -1);
                if (step >= 0 && step < targets.Count) next = targets[step];
            }
            else {
                Rectangle current = targets[index].Bounds;
                List<Target> row = targets.Where(target => down ? target.Bounds.Top > current.Top : target.Bounds.Top < current.Top).ToList();
                if (row.Count != 0) {
                    int rowTop = down ? row.Min(target => target.Bounds.Top) : row.Max(target => target.Bounds.Top);
                    int middle = current.Left + current.Width / 2;
                    next = row.Where(target => target.Bounds.Top == rowTop).OrderBy(target => Math.Abs(target.Bounds.Left + target.Bounds.Width / 2 - middle)).First();
                }
            }
            if (CircularSelection && index >= 0 && targets[index].Item != null) {
                // Past the last item (headers do not count) the selection jumps to the first one, and back.
                bool itemBeyond = down ? targets.Skip(index + 1).Any(target => target.Item != null) : targets.Take(index).Any(target => target.Item != null);
                if (next == null || !itemBeyond) next = down ? targets.FirstOrDefault(target => target.Item != null) : targets.LastOrDefault(target => target.Item != null);
            }
            if (next != null) MoveTo(next, shift, control);
        }

        // PageUp/PageDown: the last (first) item wholly in view, or when the focus is there already,
        // the farthest item one page further (List view: along its columns, a page is the view's width).
        private void MovePage(bool down, bool shift, bool control) {
            List<Target> targets = GetTargets(false);
            if (targets.Count == 0) return;
            int index = IndexOfFocus(targets);
            if (index < 0) {
                MoveTo(targets[0], shift, control);
                return;
            }
            bool list = View == BetterListViewView.List;
            Func<Rectangle, int> start = bounds => list ? bounds.Left : bounds.Top;
            Func<Rectangle, int> end = bounds => list ? bounds.Right : bounds.Bottom;
            Rectangle view = this.itemsRectangle;
            int page = list ? view.Width : view.Height;
            int step = down ? 1 : -1;
            int edge = index;
            for (int i = index + step; i >= 0 && i < targets.Count && (down ? end(targets[i].Bounds) <= end(view) : start(targets[i].Bounds) >= start(view)); i += step) edge = i;
            if (edge == index) {
                Rectangle current = targets[index].Bounds;
                for (int i = index + step; i >= 0 && i < targets.Count && (down ? end(targets[i].Bounds) <= end(current) + page : start(targets[i].Bounds) >= start(current) - page); i += step) edge = i;
                if (edge == index && index + step >= 0 && index + step < targets.Count) edge = index + step;
            }
            if (edge != index) MoveTo(targets[edge], shift, control);
        }

        // Left/Right: collapse/expand the focused group or item (Details view: to its parent or first
        // child when there is nothing to collapse or expand); in List view, the nearest item in the
        // column to the left or right; in the icon views, the previous/next item.
        private void MoveHorizontally(bool right, bool shift, bool control) {
            BetterListViewGroup group = FocusedGroup;
            if (group != null) {
                group.IsExpanded = right;
                return;
            }
            BetterListViewItem item = FocusedItem;
            if (View == BetterListViewView.Details) {
                if (item == null) return;
                bool hasChildren = item.ChildItems.Count != 0;
                if (right) {
                    if (hasChildren && !item.IsExpanded) item.IsExpanded = true;
                    else if (hasChildren) MoveToItem(item.ChildItems.FirstOrDefault(child => child.Visible && SelectionItem(child).Selectable), shift, control);
                }
                else {
                    if (hasChildren && item.IsExpanded) item.IsExpanded = false;
                    else if (item.ParentItem != null) MoveToItem(SelectionItem(item.ParentItem), shift, control);
                }
                return;
            }
            List<Target> targets = GetTargets(false);
            int current = IndexOfFocus(targets);
            if (View == BetterListViewView.List && current >= 0) {
                Rectangle bounds = targets[current].Bounds;
                List<Target> column = targets.Where(target => right ? target.Bounds.Left > bounds.Left : target.Bounds.Left < bounds.Left).ToList();
                if (column.Count == 0) return;
                int columnLeft = right ? column.Min(target => target.Bounds.Left) : column.Max(target => target.Bounds.Left);
                MoveTo(column.Where(target => target.Bounds.Left == columnLeft).OrderBy(target => Math.Abs(target.Bounds.Top - bounds.Top)).First(), shift, control);
                return;
            }
            int index = current < 0 ? 0 : current + (right ? 1 : -1);
            if (index >= 0 && index < targets.Count) MoveTo(targets[index], shift, control);
        }

        private void MoveToItem(BetterListViewItem item, bool shift, bool control) {
            if (item == null || !item.Selectable) return;
            BetterListViewItemBounds bounds = GetBounds(item);
            if (bounds != null) MoveTo(new Target { Item = item, Bounds = bounds.BoundsOuter }, shift, control);
        }

        // Moves the focus (and, without Ctrl, the selection) to an item or group header.
        private void MoveTo(Target target, bool shift, bool control) {
            if (target.Group != null) {
                FocusGroup(target.Group);
                if (!control) {
                    bool select = (GroupHeaderBehavior & BetterListViewGroupHeaderBehavior.KeyboardSelectableFocusable) == BetterListViewGroupHeaderBehavior.KeyboardSelectableFocusable;
                    SetSelection(select ? ItemsOfGroup(target.Group) : new List<BetterListViewItem>(), BetterListViewSelectionChangeMode.KeyBoard);
                }
                BetterListViewGroupBounds bounds = GetBounds(target.Group);
                if (bounds != null) EnsureVisible(bounds.BoundsOuter);
                return;
            }
            BetterListViewItem item = target.Item;
            if (shift && MultiSelect) {
                List<BetterListViewItem> range = ItemRange(this.anchorItem, item);
                if (control) range.InsertRange(0, GetSelectedItemList());
                SetSelection(range, BetterListViewSelectionChangeMode.KeyBoard);
            }
            else {
                if (!control) SetSelection(new[] { item }, BetterListViewSelectionChangeMode.KeyBoard);
                this.anchorItem = item;
            }
            FocusItem(item);
            BetterListViewItemBounds itemBounds = GetBounds(item);
            if (itemBounds != null) EnsureVisible(itemBounds.BoundsOuter);
        }

        // Scrolls the least that brings the rectangle (client coordinates) into the item area, along
        // each axis where it is not already in view or covering it.
        private void EnsureVisible(Rectangle bounds) {
            Rectangle view = this.itemsRectangle;
            SetScrollOffset(new Point(this.scrollOffset.X + RevealDelta(bounds.Left, bounds.Right, view.Left, view.Right), this.scrollOffset.Y + RevealDelta(bounds.Top, bounds.Bottom, view.Top, view.Bottom)));
        }

        private static int RevealDelta(int start, int end, int viewStart, int viewEnd) {
            if (start < viewStart && end < viewEnd) return start - viewStart;
            if (end > viewEnd && start > viewStart) return Math.Min(end - viewEnd, start - viewStart);
            return 0;
        }

        #endregion

        #region Focus, selection and check state helpers

        private void FocusItem(BetterListViewItem item) {
            if (this.focusedGroup != null) {
                this.focusedGroup = null;
                Invalidate();
            }
            SetFocusedItem(item);
        }

        private void FocusGroup(BetterListViewGroup group) {
            SetFocusedItem(null);
            this.focusedGroup = group;
            Invalidate();
        }

        // The item that is selected for this one (a parent that does not let its children be selected).
        private static BetterListViewItem SelectionItem(BetterListViewItem item) {
            while (item.ParentItem != null && !item.ParentItem.AllowSelectChildItems) item = item.ParentItem;
            return item;
        }

        // The shown, selectable items from one item to the other (display order), both included.
        private List<BetterListViewItem> ItemRange(BetterListViewItem from, BetterListViewItem to) {
            List<BetterListViewItem> items = GetTargets(false).Select(target => target.Item).ToList();
            int end = items.IndexOf(to);
            int start = from != null ? items.IndexOf(from) : -1;
            if (start < 0) start = end;
            if (end < 0) return new List<BetterListViewItem> { to };
            return items.GetRange(Math.Min(start, end), Math.Abs(end - start) + 1);
        }

        // The visible, selectable top-level items of a group (the default group: those in no group of the list).
        private List<BetterListViewItem> ItemsOfGroup(BetterListViewGroup group) {
            List<BetterListViewItem> result = new List<BetterListViewItem>();
            foreach (BetterListViewItem item in Items.InnerList) {
                BetterListViewGroup itemGroup = item.Group != null && ReferenceEquals(item.Group.listView, this) && !ReferenceEquals(item.Group, this.defaultGroup) ? item.Group : this.defaultGroup;
                if (ReferenceEquals(itemGroup, group) && item.Visible && item.Selectable) result.Add(item);
            }
            return result;
        }

        private bool HasCheckBox(BetterListViewItem item) {
            return CheckBoxes != BetterListViewCheckBoxes.Hide && item.CheckBoxAppearance != BetterListViewCheckBoxAppearance.Hide && item.CheckBoxAppearance != BetterListViewCheckBoxAppearance.None;
        }

        // The user's click or Space on an item's check box: the next state that CheckBoxes allows
        // (a radio button only checks). ThreeState and TreeView (three-state boxes in the item
        // tree) cycle through Indeterminate; how parents and children follow each other is left to
        // the CheckedItemsChanged handlers (see the Overview sample).
        private void ToggleCheckState(BetterListViewItem item) {
            if (ReadOnly || !HasCheckBox(item)) return;
            CheckState state = item.CheckState;
            CheckState next;
            if (item.CheckBoxAppearance == BetterListViewCheckBoxAppearance.RadioButton) next = CheckState.Checked;
            else if (CheckBoxes == BetterListViewCheckBoxes.ThreeState || CheckBoxes == BetterListViewCheckBoxes.TreeView) next = state == CheckState.Unchecked ? CheckState.Checked : state == CheckState.Checked ? CheckState.Indeterminate : CheckState.Unchecked;
            else next = state == CheckState.Checked ? CheckState.Unchecked : CheckState.Checked;
            if (next == state) return;
            ChangeCheckState(new[] { item }, next);
        }

        // The user's click on a sub-item check box (a radio button only checks).
        private void ToggleSubItemCheck(BetterListViewSubItem subItem) {
            if (ReadOnly || subItem == null || !subItem.CheckEnabled) return;
            subItem.Checked = subItem.CheckBoxAppearance == BetterListViewCheckBoxAppearance.RadioButton || !subItem.Checked;
        }

        #endregion
    }
}
