// Part of the stand-in for the list view library that the samples call: context menus. A right
// click shows the menu of the element under the mouse (ContextMenuStripColumns, ...Items,
// ...Groups, else ContextMenuStrip); the menu key or Shift+F10 shows the menu of the selection
// where ContextMenuStripPlacement says.
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView {

    public partial class BetterListView {

        private const int WM_CONTEXTMENU = 0x007B;

        private void InitializeContextMenus() {
            MouseUp += ContextMenuMouseUp;
            KeyDown += ContextMenuKeyDown;
        }

        protected override void WndProc(ref Message m) {
            // The control shows its menus itself (right button up, menu keys), so the system's
            // request would only show ContextMenuStrip a second time.
            if (m.Msg == WM_CONTEXTMENU && (ContextMenuStrip != null || ContextMenuStripColumns != null || ContextMenuStripItems != null || ContextMenuStripGroups != null)) return;
            base.WndProc(ref m);
        }

        private void ContextMenuMouseUp(object sender, MouseEventArgs e) {
            if (e.Button != MouseButtons.Right || !ClientRectangle.Contains(e.Location)) return;
            BetterListViewHitTestInfo hit = HitTest(e.Location);
            ContextMenuStrip strip = null;
            if (hit.ColumnHeaderHit != null) strip = ContextMenuStripColumns;
            else if (hit.ItemDisplay != null) strip = ContextMenuStripItems;
            else if (hit.Group != null) strip = ContextMenuStripGroups;
            ShowContextMenu(strip ?? ContextMenuStrip, e.Location);
        }

        private void ContextMenuKeyDown(object sender, KeyEventArgs e) {
            if (e.KeyData != Keys.Apps && e.KeyData != (Keys.Shift | Keys.F10)) return;
            e.Handled = true;
            EnsureLayout();
            // The selection's menu, at its focused (else first) visible item.
            List<BetterListViewItem> selection = GetSelectedItemList();
            BetterListViewItem item = FocusedItem != null && FocusedItem.Selected ? FocusedItem : selection.Count != 0 ? selection[0] : null;
            BetterListViewItemBounds bounds = GetBounds(item);
            Rectangle itemArea = bounds != null ? Rectangle.Intersect(bounds.BoundsSelection, this.itemsRectangle) : Rectangle.Empty;
            ContextMenuStrip strip = selection.Count != 0 ? (ContextMenuStripItems ?? ContextMenuStrip) : ContextMenuStrip;
            Point location = this.itemsRectangle.Location;
            switch (ContextMenuStripPlacement) {
                case BetterListViewContextMenuPlacement.Mouse:
                    location = PointToClient(Control.MousePosition);
                    break;
                case BetterListViewContextMenuPlacement.TopLeft:
                    break;
                case BetterListViewContextMenuPlacement.WindowsExplorer:
                    // In the middle of the item.
                    if (!itemArea.IsEmpty) location = new Point(itemArea.Left + itemArea.Width / 2, itemArea.Top + itemArea.Height / 2);
                    break;
                default:
                    // Just below the item.
                    if (!itemArea.IsEmpty) location = new Point(itemArea.Left, itemArea.Bottom);
                    break;
            }
            ShowContextMenu(strip, location);
        }

        private void ShowContextMenu(ContextMenuStrip strip, Point location) {
            if (strip == null) return;
            strip.Show(this, location);
        }
    }
}
