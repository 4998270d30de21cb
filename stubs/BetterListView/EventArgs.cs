// Stand-in for the BetterListView library: event data (the drawing ones live with the painting code).
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView {

    public class BetterListViewAfterItemSortEventArgs : EventArgs {
        internal BetterListViewAfterItemSortEventArgs() {
        }
    }

    public class BetterListViewLabelEditEventArgs : EventArgs {
        internal BetterListViewLabelEditEventArgs(BetterListViewSubItem subItem, string label) {
            SubItem = subItem;
            Label = label;
        }

        public BetterListViewSubItem SubItem { get; private set; }

        public string Label { get; private set; }
    }

    public class BetterListViewLabelEditCancelEventArgs : EventArgs {
        internal BetterListViewLabelEditCancelEventArgs(BetterListViewSubItem subItem, string label) {
            SubItem = subItem;
            Label = label;
        }

        public BetterListViewSubItem SubItem { get; private set; }

        public string Label { get; private set; }

        // Set to true to throw the edited label away.
        public bool CancelEdit { get; set; }
    }

    public class BetterListViewColumnReorderEventArgs : CancelEventArgs {
        internal BetterListViewColumnReorderEventArgs(int indexSource, int indexTarget) {
            IndexSource = indexSource;
            IndexTarget = indexTarget;
        }

        public int IndexSource { get; private set; }

        public int IndexTarget { get; private set; }
    }

    public class BetterListViewColumnReorderedEventArgs : EventArgs {
    }

    public class BetterListViewItemReorderEventArgs : EventArgs {
        internal BetterListViewItemReorderEventArgs(BetterListViewItemCollection sourceItems, BetterListViewAddress targetAddress) {
            SourceItems = sourceItems;
            TargetAddress = targetAddress;
        }

        public BetterListViewItemCollection SourceItems { get; private set; }

        // Index: the target position before the move (may equal the item count).
        public BetterListViewAddress TargetAddress { get; private set; }
    }

    public class BetterListViewSelectedItemsChangedEventArgs : EventArgs {
        internal BetterListViewSelectedItemsChangedEventArgs(BetterListViewSelectedItemCollection selectedItemsNew, BetterListViewSelectionChangeMode selectionChangeMode) {
            SelectedItemsNew = selectedItemsNew;
            SelectionChangeMode = selectionChangeMode;
        }

        public BetterListViewSelectedItemCollection SelectedItemsNew { get; private set; }

        public BetterListViewSelectionChangeMode SelectionChangeMode { get; private set; }
    }

    public class BetterListViewRequestEmbeddedControlEventArgs : EventArgs {
        internal BetterListViewRequestEmbeddedControlEventArgs(BetterListViewSubItem subItem, BetterListViewEmbeddedControlPlacement controlPlacement) {
            SubItem = subItem;
            ControlPlacement = controlPlacement;
        }

        public BetterListViewSubItem SubItem { get; private set; }

        // The handler may replace it before returning the editor.
        public BetterListViewEmbeddedControlPlacement ControlPlacement { get; set; }
    }

    public class BetterListViewDragDropEffectSettingEventArgs : EventArgs {
        internal BetterListViewDragDropEffectSettingEventArgs(DragDropEffects effect, bool isItemReorder) {
            Effect = effect;
            IsItemReorder = isItemReorder;
        }

        public DragDropEffects Effect { get; set; }

        public bool IsItemReorder { get; private set; }
    }

    public class BetterListViewItemDropEventArgs : DragEventArgs {
        internal BetterListViewItemDropEventArgs(DragEventArgs dragEventArgs, BetterListViewItem item, BetterListViewDropPart itemDropPart)
            : base(dragEventArgs.Data, dragEventArgs.KeyState, dragEventArgs.X, dragEventArgs.Y, dragEventArgs.AllowedEffect, dragEventArgs.Effect) {
            Item = item;
            ItemDropPart = itemDropPart;
        }

        // Null when dropped on empty space.
        public BetterListViewItem Item { get; private set; }

        public BetterListViewDropPart ItemDropPart { get; private set; }
    }

    public class BetterListViewItemActivateEventArgs : EventArgs {
        internal BetterListViewItemActivateEventArgs(BetterListViewItem item) {
            Item = item;
        }

        public BetterListViewItem Item { get; private set; }
    }

    public class BetterListViewFormatItemEventArgs : EventArgs {
        internal BetterListViewFormatItemEventArgs(BetterListViewItem item, int subItemIndex, string currentText) {
            Item = item;
            SubItemIndex = subItemIndex;
            CurrentText = currentText;
        }

        public BetterListViewItem Item { get; private set; }

        // 0 = the item's own text.
        public int SubItemIndex { get; private set; }

        public string CurrentText { get; private set; }

        // Null leaves the displayed text at CurrentText.
        public string NewText { get; set; }
    }

    public class BetterListViewItemCollapseEventArgs : EventArgs {
        internal BetterListViewItemCollapseEventArgs(BetterListViewItem item) {
            Item = item;
        }

        public BetterListViewItem Item { get; private set; }
    }

    public class BetterListViewItemExpandEventArgs : EventArgs {
        internal BetterListViewItemExpandEventArgs(BetterListViewItem item) {
            Item = item;
        }

        public BetterListViewItem Item { get; private set; }
    }

    public class BetterListViewCheckedItemsChangedEventArgs : EventArgs {
        internal BetterListViewCheckedItemsChangedEventArgs(BetterListViewItemCollection items, BetterListViewCheckStateCollection oldCheckStates, CheckState newCheckState) {
            Items = items;
            OldCheckStates = oldCheckStates;
            NewCheckState = newCheckState;
        }

        // Items and OldCheckStates are parallel.
        public BetterListViewItemCollection Items { get; private set; }

        public BetterListViewCheckStateCollection OldCheckStates { get; private set; }

        public CheckState NewCheckState { get; private set; }
    }

    public class BetterListViewItemCheckedEventArgs : EventArgs {
        internal BetterListViewItemCheckedEventArgs(BetterListViewItem item, CheckState newCheckState) {
            Item = item;
            NewCheckState = newCheckState;
        }

        public BetterListViewItem Item { get; private set; }

        public CheckState NewCheckState { get; private set; }
    }

    public class BetterListViewFocusedItemChangedEventArgs : EventArgs {
        internal BetterListViewFocusedItemChangedEventArgs(BetterListViewItem focusedItemOld, BetterListViewItem focusedItemNew) {
            FocusedItemOld = focusedItemOld;
            FocusedItemNew = focusedItemNew;
        }

        public BetterListViewItem FocusedItemOld { get; private set; }

        public BetterListViewItem FocusedItemNew { get; private set; }
    }
}
