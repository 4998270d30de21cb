// Part of the stand-in for the list view library that the samples call: tooltips. The part under
// the mouse (a column header, group header, item or sub-item, at the location its
// BetterListViewToolTipInfo names, else the control-wide ToolTipInfo) is shown in a Windows Forms
// ToolTip after the usual delay; PopupToolTip is raised before it shows, and DrawToolTip paints an
// owner-drawn one.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView {

    public partial class BetterListView {

        private const int ToolTipInitialDelay = 500;
        private const int ToolTipReshowDelay = 100;
        private const int ToolTipAutoPopDelay = 5000;
        private const int ToolTipBorderWidth = 3;

        private ToolTip toolTip;
        private Timer toolTipTimer;
        private ToolTipTarget toolTipTarget;
        private Point toolTipMouse;
        private string toolTipText;

        /// <summary>A tooltip and the client area it covers.</summary>
        private sealed class ToolTipTarget {
            public BetterListViewToolTipInfo Info;
            public Rectangle Area;

            public bool Same(ToolTipTarget other) {
                return other != null && ReferenceEquals(this.Info, other.Info) && this.Area == other.Area;
            }
        }

        /// <summary>The text of the tooltip shown for the part under the mouse; null when none.</summary>
        internal string ToolTipText {
            get { return this.toolTipText; }
        }

        private void InitializeToolTips() {
            this.toolTipTimer = new Timer();
            this.toolTipTimer.Tick += ToolTipTimerTick;
            MouseMove += ToolTipMouseMove;
            MouseLeave += ToolTipMouseLeave;
            MouseDown += delegate { HideToolTip(); };
            MouseWheel += delegate { HideToolTip(); };
            KeyDown += delegate { HideToolTip(); };
            VisibleChanged += delegate { HideToolTip(); };
            HandleDestroyed += delegate { HideToolTip(); };
            Disposed += delegate {
                HideToolTip();
                this.toolTipTimer.Dispose();
            };
        }

        private void ToolTipMouseMove(object sender, MouseEventArgs e) {
            this.toolTipMouse = e.Location;
            ToolTipTarget target = FindToolTip(e.Location);
            if (target == null ? this.toolTipTarget == null : target.Same(this.toolTipTarget)) return;
            bool wasVisible = this.toolTipText != null;
            HideToolTip();
            this.toolTipTarget = target;
            if (target == null) return;
            // A tooltip that follows another comes sooner.
            this.toolTipTimer.Interval = wasVisible ? ToolTipReshowDelay : ToolTipInitialDelay;
            this.toolTipTimer.Start();
        }

        private void ToolTipMouseLeave(object sender, EventArgs e) {
            // Showing a tooltip window can report a leave while the mouse is still over the list.
            if (IsHandleCreated && ClientRectangle.Contains(PointToClient(Control.MousePosition))) return;
            HideToolTip();
        }

        private void ToolTipTimerTick(object sender, EventArgs e) {
            this.toolTipTimer.Stop();
            ToolTipTarget target = this.toolTipTarget;
            if (target == null || IsDisposed || !IsHandleCreated) return;
            BetterListViewToolTipInfo info = target.Info;
            ToolTip newToolTip = new ToolTip();
            newToolTip.OwnerDraw = info.ToolTipOwnerDraw;
            newToolTip.IsBalloon = info.IsBalloon;
            newToolTip.ShowAlways = info.ShowAlways;
            newToolTip.UseAnimation = info.UseAnimation;
            newToolTip.UseFading = info.UseFading;
            newToolTip.ToolTipIcon = info.ToolTipIcon;
            newToolTip.ToolTipTitle = info.ToolTipTitle;
            if (!info.ForeColor.IsEmpty) newToolTip.ForeColor = info.ForeColor;
            if (!info.BackColor.IsEmpty) newToolTip.BackColor = info.BackColor;
            newToolTip.Popup += delegate(object s, PopupEventArgs popupEventArgs) {
                RaisePopupToolTip(popupEventArgs);
                if (popupEventArgs.Cancel) this.toolTipText = null;
            };
            newToolTip.Draw += delegate(object s, DrawToolTipEventArgs drawEventArgs) { RaiseDrawToolTip(drawEventArgs); };
            this.toolTip = newToolTip;
            this.toolTipText = info.Text;
            // Below the mouse cursor, as the system places tooltips.
            newToolTip.Show(info.Text, this, new Point(this.toolTipMouse.X, this.toolTipMouse.Y + SystemInformation.CursorSize.Height * 2 / 3), ToolTipAutoPopDelay);
        }

        private void HideToolTip() {
            this.toolTipTimer.Stop();
            this.toolTipTarget = null;
            this.toolTipText = null;
            if (this.toolTip == null) return;
            ToolTip oldToolTip = this.toolTip;
            this.toolTip = null;
            if (IsHandleCreated) oldToolTip.Hide(this);
            oldToolTip.Dispose();
        }

        /// <summary>The tooltip for a point in client coordinates, or null.</summary>
        private ToolTipTarget FindToolTip(Point point) {
            if (!ShowToolTips || IsEditing || !ClientRectangle.Contains(point)) return null;
            BetterListViewHitTestInfo hit = HitTest(point);
            ToolTipTarget target = null;
            if (hit.ColumnHeaderHit != null) {
                if (ShowToolTipsColumns) target = FindColumnToolTip(hit.ColumnHeaderHit, point);
            }
            else if (hit.ItemDisplay != null) {
                BetterListViewItem item = hit.ItemDisplay;
                BetterListViewItemBounds bounds = GetBounds(item);
                if (ShowToolTipsSubItems && hit.ColumnIndex > 0 && hit.SubItem != null && hit.ColumnIndex < bounds.SubItemBounds.Count) {
                    target = FindSubItemToolTip(hit.SubItem, bounds.SubItemBounds[hit.ColumnIndex], point);
                }
                if (target == null) target = FindItemToolTip(item, bounds, point);
            }
            else if (hit.Group != null) {
                if (ShowToolTipsGroups) target = FindGroupToolTip(hit.Group, point);
            }
            if (target == null && ToolTipInfo != null) {
                target = Match(ToolTipInfo, point, ClientRectangleInner.Location, ClientRectangle, Rectangle.Empty, Rectangle.Empty, Rectangle.Empty, Rectangle.Empty, Rectangle.Empty, Rectangle.Empty);
            }
            return target;
        }

        private ToolTipTarget FindColumnToolTip(BetterListViewColumnHeader column, Point point) {
            BetterListViewColumnHeaderBounds bounds = GetBounds(column);
            if (bounds == null) return null;
            Rectangle outer = bounds.BoundsOuter;
            Rectangle text = TextExtent(column.Text, column.Font, bounds.BoundsText, column.AlignHorizontal, column.AlignVertical, ColumnTextLines(column));
            // The sort glyph painted at the top centre of a sorted column.
            Rectangle sortGlyph = Rectangle.Empty;
            foreach (BetterListViewSortInfo sortInfo in SortList) {
                if (sortInfo.ColumnIndex == column.Index) sortGlyph = new Rectangle(outer.Left + outer.Width / 2 - 6, outer.Top, 13, 7);
            }
            return FindToolTip(column.ToolTips, point, outer.Location, outer, text, bounds.BoundsImage, Rectangle.Empty, Rectangle.Empty, sortGlyph, outer);
        }

        private ToolTipTarget FindGroupToolTip(BetterListViewGroup group, Point point) {
            BetterListViewGroupBounds bounds = GetBounds(group);
            if (bounds == null) return null;
            return FindToolTip(group.ToolTips, point, bounds.BoundsInner.Location, bounds.BoundsOuter, bounds.BoundsText, bounds.BoundsImage, Rectangle.Empty, bounds.BoundsExpandButton, Rectangle.Empty, bounds.BoundsOuter);
        }

        private ToolTipTarget FindItemToolTip(BetterListViewItem item, BetterListViewItemBounds bounds, Point point) {
            if (bounds.SubItemBounds.Count == 0) return null;
            BetterListViewSubItem subItem = item.SubItems[0];
            BetterListViewSubItemBounds cell = bounds.SubItemBounds[0];
            return FindToolTip(subItem.ToolTips, point, bounds.BoundsInner.Location, bounds.BoundsOuter, cell.BoundsText, cell.BoundsImage, bounds.BoundsCheckBox, bounds.BoundsExpandButton, Rectangle.Empty, bounds.BoundsOuter);
        }

        private ToolTipTarget FindSubItemToolTip(BetterListViewSubItem subItem, BetterListViewSubItemBounds cell, Point point) {
            return FindToolTip(subItem.ToolTips, point, cell.BoundsInner.Location, cell.BoundsOuter, cell.BoundsText, cell.BoundsImage, cell.BoundsCheckBox, Rectangle.Empty, Rectangle.Empty, cell.BoundsOuter);
        }

        // The first tooltip of the element whose part holds the point; the small parts come before
        // the border, and the border before the whole element.
        private static ToolTipTarget FindToolTip(BetterListViewToolTipInfoCollection toolTips, Point point, Point origin, Rectangle whole, Rectangle text, Rectangle image, Rectangle checkBox, Rectangle expandButton, Rectangle sortGlyph, Rectangle border) {
            ToolTipTarget found = null;
            int foundRank = int.MaxValue;
            foreach (BetterListViewToolTipInfo info in toolTips) {
                ToolTipTarget target = Match(info, point, origin, whole, text, image, checkBox, expandButton, sortGlyph, border);
                if (target == null) continue;
                int rank = Rank(info);
                if (rank < foundRank) {
                    found = target;
                    foundRank = rank;
                }
            }
            return found;
        }

        private static int Rank(BetterListViewToolTipInfo info) {
            switch (info.Location) {
                case BetterListViewToolTipLocation.Custom: return info.CustomBounds.IsEmpty ? 4 : 0;
                case BetterListViewToolTipLocation.Border: return 3;
                case BetterListViewToolTipLocation.Center: return 5;
                default: return 1;
            }
        }

        // The tooltip with the area of its part when that holds the point, else null.
        private static ToolTipTarget Match(BetterListViewToolTipInfo info, Point point, Point origin, Rectangle whole, Rectangle text, Rectangle image, Rectangle checkBox, Rectangle expandButton, Rectangle sortGlyph, Rectangle border) {
            Rectangle area;
            switch (info.Location) {
                case BetterListViewToolTipLocation.Text: area = text; break;
                case BetterListViewToolTipLocation.Image: area = image; break;
                case BetterListViewToolTipLocation.CheckBox: area = checkBox; break;
                case BetterListViewToolTipLocation.ExpandButton: area = expandButton; break;
                case BetterListViewToolTipLocation.SortGlyph: area = sortGlyph; break;
                case BetterListViewToolTipLocation.Border:
                    // A band along the edges of the element.
                    area = border;
                    if (Rectangle.Inflate(border, -ToolTipBorderWidth, -ToolTipBorderWidth).Contains(point)) return null;
                    break;
                case BetterListViewToolTipLocation.Custom:
                    // A rectangle relative to the element's content, or the whole element.
                    area = info.CustomBounds.IsEmpty ? whole : Rectangle.Intersect(new Rectangle(origin.X + info.CustomBounds.X, origin.Y + info.CustomBounds.Y, info.CustomBounds.Width, info.CustomBounds.Height), whole);
                    break;
                default: area = whole; break;
            }
            if (area.Width <= 0 || area.Height <= 0 || !area.Contains(point) || string.IsNullOrEmpty(info.Text)) return null;
            return new ToolTipTarget { Info = info, Area = area };
        }

        // Where the text painted into the bounds actually lies.
        private static Rectangle TextExtent(string text, Font font, Rectangle bounds, TextAlignmentHorizontal alignHorizontal, TextAlignmentVertical alignVertical, int lines) {
            if (string.IsNullOrEmpty(text) || bounds.Width <= 0 || bounds.Height <= 0) return Rectangle.Empty;
            SizeF measured;
            using (StringFormat format = CreateStringFormat(TextAlignmentHorizontal.Left, TextAlignmentVertical.Top, TextTrimming.None, lines, false)) {
                measured = measureGraphics.MeasureString(FirstLines(text, lines), font, lines == 1 ? int.MaxValue : bounds.Width, format);
            }
            Size size = new Size(Math.Min(bounds.Width, (int)Math.Ceiling(measured.Width)), Math.Min(bounds.Height, (int)Math.Ceiling(measured.Height)));
            int x = alignHorizontal == TextAlignmentHorizontal.Center ? bounds.Left + (bounds.Width - size.Width) / 2 : alignHorizontal == TextAlignmentHorizontal.Right ? bounds.Right - size.Width : bounds.Left;
            int y = alignVertical == TextAlignmentVertical.Top ? bounds.Top : alignVertical == TextAlignmentVertical.Bottom ? bounds.Bottom - size.Height : bounds.Top + (bounds.Height - size.Height) / 2;
            return new Rectangle(x, y, size.Width, size.Height);
        }
    }
}
