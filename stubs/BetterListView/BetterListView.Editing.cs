// Part of the stand-in for the list view library that the samples call: label editing as a user
// starts and ends it. An edit starts as LabelEditActivation allows (F2, a click on the selected
// item, a single click, at once or after the double-click time, a double click) or by BeginEdit();
// the cell gets a text box (Text mode) or the embedded control that RequestEmbeddedControl returns
// (none: the cell is not editable), placed at ControlPlacement and loaded with GetData. The
// editor's RequestAccept (Enter, leaving it) commits through AfterLabelEditCancel (the veto),
// SetData and AfterLabelEdit; RequestCancel (Escape) drops the edit. Left/Right move the edit to
// the neighbouring cells; the editor follows scrolling. ReadOnly lists are not edited.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView {

    public partial class BetterListView {

        private IBetterListViewEmbeddedControl editor;
        private BetterListViewSubItem editedSubItem;
        private Point editorOffset;                         // editor location less its cell's
        private int focusedColumn;                          // the cell of the focused item that F2 edits: the last one clicked
        private BetterListViewSubItem clickEditSubItem;     // mouse down on a cell that the click may edit
        private Point clickEditLocation;
        private BetterListViewSubItem pendingEditSubItem;   // a click's edit, waiting out the double-click time
        private Timer pendingEditTimer;
        private bool focusedByClick;                        // the list got the focus from the press being handled
        private bool editEndedByClick;                      // a press in the list ended the edit (the focus came from the editor)

        internal bool IsEditing {
            get { return editor != null; }
        }

        private void InitializeEditing() {
            GotFocus += delegate {
                focusedByClick = Control.MouseButtons != MouseButtons.None && !editEndedByClick;
                editEndedByClick = false;
            };
        }

        // Starts label editing of the focused (else first selected) item.
        public void BeginEdit() {
            BetterListViewItem item = focusedItem;
            if (item == null) {
                List<BetterListViewItem> selection = GetSelectedItemList();
                if (selection.Count != 0) {
                    item = selection[0];
                }
            }
            if (item != null) {
                BeginEditCore(item.SubItems[0]);
            }
        }

        #region User input (called from BetterListView.Input.cs)

        // F2 (Keyboard activation) edits the focused item's last clicked cell, else its label.
        internal bool LabelEditKeyDown(KeyEventArgs e) {
            if (e.KeyCode != Keys.F2 || e.Modifiers != Keys.None || (labelEditActivation & BetterListViewLabelEditActivation.Keyboard) == 0) {
                return false;
            }
            BetterListViewItem item = focusedItem;
            if (item == null || !item.Selected) {
                return false;
            }
            return (focusedColumn > 0 && focusedColumn < item.SubItems.Count && BeginEditCore(item.SubItems[focusedColumn])) || BeginEditCore(item.SubItems[0]);
        }

        // Mouse down, before the click changes the selection: remembers the cell when the click may
        // start an edit (SingleClick: any item; SecondClick: an item that was selected alone
        // already; without ClickThrough not the click that gives the list the focus).
        internal void LabelEditMouseDown(MouseEventArgs e) {
            bool hadFocus = ContainsFocus && !focusedByClick;
            focusedByClick = false;
            CancelPendingEdit();
            clickEditSubItem = null;
            // A press on the list beside the editor accepts the edit (the editor may still hold
            // the focus, e.g. in its drop-down).
            EndEdit(true);
            if (e.Button != MouseButtons.Left || e.Clicks > 1 || Control.ModifierKeys != Keys.None) {
                return;
            }
            BetterListViewHitTestInfo hit = HitTest(e.Location);
            if (hit.SubItem == null || hit.ItemSelection == null ||
                (hit.Locations & (BetterListViewHitTestInfo.ItemExpandButton | BetterListViewHitTestInfo.ItemCheckBox | BetterListViewHitTestInfo.SubItemCheckBox)) != 0) {
                return;
            }
            focusedColumn = hit.SubItem.Index;
            BetterListViewLabelEditActivation activation = labelEditActivation;
            if (!hadFocus && (activation & BetterListViewLabelEditActivation.ClickThrough) == 0) {
                return;
            }
            bool selectedAlone = hit.ItemSelection.Selected && GetSelectedItemList().Count == 1;
            if ((activation & BetterListViewLabelEditActivation.SingleClick) != 0 || ((activation & BetterListViewLabelEditActivation.SecondClick) != 0 && selectedAlone)) {
                clickEditSubItem = hit.SubItem;
                clickEditLocation = e.Location;
            }
        }

        // Mouse up on the cell pressed (no drag): the edit starts at once (Immediate) or when no
        // double click follows.
        internal void LabelEditMouseUp(MouseEventArgs e) {
            BetterListViewSubItem subItem = clickEditSubItem;
            clickEditSubItem = null;
            if (subItem == null || e.Button != MouseButtons.Left) {
                return;
            }
            Size dragSize = SystemInformation.DragSize;
            if (Math.Abs(e.X - clickEditLocation.X) > dragSize.Width || Math.Abs(e.Y - clickEditLocation.Y) > dragSize.Height || !ReferenceEquals(HitTest(e.Location).SubItem, subItem)) {
                return;
            }
            if ((labelEditActivation & BetterListViewLabelEditActivation.Immediate) != 0) {
                BeginEditCore(subItem);
                return;
            }
            if (pendingEditTimer == null) {
                pendingEditTimer = new Timer();
                pendingEditTimer.Tick += PendingEditTimerTick;
            }
            pendingEditSubItem = subItem;
            pendingEditTimer.Interval = Math.Max(1, SystemInformation.DoubleClickTime);
            pendingEditTimer.Start();
        }

        // A double click drops a click's pending edit; with DoubleClick activation it edits the cell.
        internal void LabelEditDoubleClick() {
            CancelPendingEdit();
            clickEditSubItem = null;
            BetterListViewHitTestInfo hit = mouseDownHit;
            if ((labelEditActivation & BetterListViewLabelEditActivation.DoubleClick) == 0 || hit == null || hit.SubItem == null || hit.ItemSelection == null ||
                (hit.Locations & (BetterListViewHitTestInfo.ItemExpandButton | BetterListViewHitTestInfo.ItemCheckBox | BetterListViewHitTestInfo.SubItemCheckBox)) != 0) {
                return;
            }
            BeginEditCore(hit.SubItem);
        }

        private void PendingEditTimerTick(object sender, EventArgs e) {
            BetterListViewSubItem subItem = pendingEditSubItem;
            CancelPendingEdit();
            if (subItem != null && subItem.Item != null && subItem.Item.Selected && !IsDisposed && ContainsFocus) {
                BeginEditCore(subItem);
            }
        }

        private void CancelPendingEdit() {
            pendingEditSubItem = null;
            if (pendingEditTimer != null) {
                pendingEditTimer.Stop();
            }
        }

        #endregion

        #region The editor

        // Opens an editor on the sub-item as LabelEditModeItems / LabelEditModeSubItems say; false
        // when the cell is not editable. An open edit is accepted first.
        internal bool BeginEditCore(BetterListViewSubItem subItem) {
            if (readOnly || subItem == null || subItem.Item == null || !ReferenceEquals(subItem.Item.listView, this) || (subItem.Index != 0 && subItem.Index >= Columns.Count)) {
                return false;
            }
            BetterListViewLabelEditMode mode = subItem.Index == 0 ? labelEditModeItems : labelEditModeSubItems;
            if (mode == 0) {
                return false;
            }
            CancelPendingEdit();
            BetterListViewItemBounds itemBounds = GetBounds(subItem.Item);
            if (itemBounds == null) {
                return false;
            }
            EnsureVisible(subItem.Index < itemBounds.SubItemBounds.Count ? itemBounds.SubItemBounds[subItem.Index].BoundsOuter : itemBounds.BoundsOuter);
            Rectangle boundsCell = CellBounds(subItem);
            Rectangle boundsText = Rectangle.Empty;
            if (subItem.Index < itemBounds.SubItemBounds.Count) {
                boundsText = itemBounds.SubItemBounds[subItem.Index].BoundsTextArea;
            }
            if (boundsText.IsEmpty) {
                boundsText = boundsCell;
            }
            BetterListViewEmbeddedControlPlacement placement = new BetterListViewEmbeddedControlPlacement(boundsText, boundsCell, false, ContentAlignment.MiddleLeft);

            IBetterListViewEmbeddedControl newEditor;
            if (mode == BetterListViewLabelEditMode.Text || RequestEmbeddedControl == null) {
                newEditor = new BetterListViewTextBoxEmbeddedControl();
            }
            else {
                BetterListViewRequestEmbeddedControlEventArgs eventArgs = new BetterListViewRequestEmbeddedControlEventArgs(subItem, placement);
                newEditor = RaiseRequestEmbeddedControl(eventArgs);
                placement = eventArgs.ControlPlacement ?? placement;
            }
            Control control = newEditor as Control;
            if (control == null) {
                return false;
            }
            EndEdit(true);
            if (subItem.Item == null || !ReferenceEquals(subItem.Item.listView, this)) {
                control.Dispose();
                return false;
            }

            editor = newEditor;
            editedSubItem = subItem;
            control.Font = subItem.Font;
            newEditor.GetData(subItem, subItem.Text);
            control.Bounds = placement.GetBounds(control is UserControl ? control.Size : control.PreferredSize);
            newEditor.SetSize(subItem, placement);
            // An editor taller than the room below the cell opens upwards.
            Rectangle bounds = control.Bounds;
            if (bounds.Bottom > ClientRectangle.Bottom - BorderSize) {
                control.Top = Math.Max(ClientRectangle.Top + BorderSize, ClientRectangle.Bottom - BorderSize - bounds.Height);
            }
            editorOffset = new Point(control.Left - boundsCell.Left, control.Top - boundsCell.Top);
            newEditor.RequestAccept += EditorRequestAccept;
            newEditor.RequestCancel += EditorRequestCancel;
            HookEditorKeys(control, true);
            Controls.Add(control);
            control.BringToFront();
            control.Focus();
            return true;
        }

        // Closes the editor; accept: the label goes into the sub-item unless AfterLabelEditCancel vetoes it.
        internal void EndEdit(bool accept) {
            IBetterListViewEmbeddedControl currentEditor = editor;
            BetterListViewSubItem subItem = editedSubItem;
            if (currentEditor == null) {
                return;
            }
            editor = null;
            editedSubItem = null;
            currentEditor.RequestAccept -= EditorRequestAccept;
            currentEditor.RequestCancel -= EditorRequestCancel;
            Control control = (Control)currentEditor;
            HookEditorKeys(control, false);
            try {
                if (accept) {
                    string label = currentEditor.LabelText;
                    BetterListViewLabelEditCancelEventArgs cancelArgs = new BetterListViewLabelEditCancelEventArgs(subItem, label);
                    RaiseAfterLabelEditCancel(cancelArgs);
                    if (!cancelArgs.CancelEdit) {
                        currentEditor.SetData(subItem, label);
                        WriteBoundValue(subItem);
                        RaiseAfterLabelEdit(new BetterListViewLabelEditEventArgs(subItem, label));
                    }
                }
            }
            finally {
                bool hadFocus = control.ContainsFocus;
                editEndedByClick = Control.MouseButtons != MouseButtons.None && IsHandleCreated && ClientRectangle.Contains(PointToClient(Control.MousePosition));
                control.Visible = false;
                Controls.Remove(control);
                // The editor may be inside its own key or focus handler: it is disposed afterwards.
                if (IsHandleCreated && !IsDisposed) {
                    BeginInvoke((MethodInvoker)control.Dispose);
                }
                else {
                    control.Dispose();
                }
                if (hadFocus) {
                    Focus();
                }
                RefreshView();
            }
        }

        // The cell of a sub-item (client coordinates, scrolled).
        private Rectangle CellBounds(BetterListViewSubItem subItem) {
            BetterListViewItemBounds itemBounds = GetBounds(subItem.Item);
            if (itemBounds == null) {
                return Rectangle.Empty;
            }
            if (subItem.Index < itemBounds.SubItemBounds.Count) {
                return itemBounds.SubItemBounds[subItem.Index].BoundsInner;
            }
            return itemBounds.BoundsInner;
        }

        private void EditorRequestAccept(object sender, EventArgs e) {
            if (!ReferenceEquals(sender, editor)) {
                return;
            }
            Control control = (Control)sender;
            if (Control.MouseButtons != MouseButtons.None && IsHandleCreated &&
                control.RectangleToScreen(control.ClientRectangle).Contains(Control.MousePosition)) {
                // A press inside the editor moves the focus between its own controls, and the one
                // losing it may ask to accept before the next one reports having it (Mono): decided
                // once the focus has moved.
                BeginInvoke((MethodInvoker)delegate {
                    if (ReferenceEquals(editor, sender) && !control.ContainsFocus) {
                        EndEdit(true);
                    }
                });
                return;
            }
            EndEdit(true);
        }

        private void EditorRequestCancel(object sender, EventArgs e) {
            if (ReferenceEquals(sender, editor)) {
                EndEdit(false);
            }
        }

        // The editor and the controls inside it report Left/Right to the list.
        private void HookEditorKeys(Control control, bool hook) {
            if (hook) {
                control.KeyDown += EditorKeyDown;
            }
            else {
                control.KeyDown -= EditorKeyDown;
            }
            foreach (Control child in control.Controls) {
                HookEditorKeys(child, hook);
            }
        }

        // Keys pressed in the editor come here first (the editor's controls pass them to their parent).
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData) {
            if (editor != null && (keyData == Keys.Left || keyData == Keys.Right) && ((Control)editor).ContainsFocus && MoveEdit(FocusedControl((Control)editor), keyData == Keys.Right)) {
                return true;
            }
            return base.ProcessCmdKey(ref msg, keyData);
        }

        // Keys that reach the editor's own KeyDown (input sent straight to it).
        private void EditorKeyDown(object sender, KeyEventArgs e) {
            if (editor != null && e.Modifiers == Keys.None && (e.KeyCode == Keys.Left || e.KeyCode == Keys.Right) && MoveEdit(sender as Control, e.KeyCode == Keys.Right)) {
                e.Handled = true;
                e.SuppressKeyPress = true;
            }
        }

        private static Control FocusedControl(Control control) {
            foreach (Control child in control.Controls) {
                if (child.ContainsFocus) {
                    return FocusedControl(child);
                }
            }
            return control;
        }

        // Left/Right move the edit to the previous/next editable cell of the item (from a text box
        // only at its first/last position); past the last one the edit stays. False: the key is
        // the editor's.
        private bool MoveEdit(Control source, bool right) {
            TextBoxBase textBox = source as TextBoxBase;
            if (textBox != null && (textBox.SelectionLength != 0 || textBox.SelectionStart != (right ? textBox.TextLength : 0))) {
                return false;
            }
            BetterListViewSubItem current = editedSubItem;
            BetterListViewItem item = current != null ? current.Item : null;
            if (item == null) {
                return false;
            }
            int count = Math.Min(item.SubItems.Count, Math.Max(1, Columns.Count));
            for (int index = current.Index + (right ? 1 : -1); index >= 0 && index < count; index += right ? 1 : -1) {
                if (BeginEditCore(item.SubItems[index])) {
                    focusedColumn = index;
                    break;
                }
            }
            return true;
        }

        // The editor moves with its cell; scrolled out of view, the edit is accepted.
        private void EditorFollowScroll() {
            if (editor == null) {
                return;
            }
            Rectangle cell = CellBounds(editedSubItem);
            if (cell.IsEmpty || cell.Top < itemsRectangle.Top || cell.Bottom > itemsRectangle.Bottom || cell.Right <= itemsRectangle.Left || cell.Left >= itemsRectangle.Right) {
                EndEdit(true);
                return;
            }
            ((Control)editor).Location = new Point(cell.Left + editorOffset.X, cell.Top + editorOffset.Y);
        }

        #endregion
    }
}
