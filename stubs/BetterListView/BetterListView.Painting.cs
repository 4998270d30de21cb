// Part of the stand-in for the list view library that the samples call: plain painting of the
// layout (background, group headers, items, column headers, empty text, insertion mark) through
// DrawingRedrawCore and the overridable OnDraw... methods, with the drawing events and their data.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView {

    /// <summary>
    /// Paints the control in one pass from OnPaint, which records the clip as the invalidation
    /// region only when optimized invalidation is on and the clip does not cover the client area,
    /// and then calls DrawingRedrawCore. That method fills the background, then, clipped to the
    /// items rectangle, tints the sorted columns in Details view, draws the empty text when there
    /// is nothing to show, draws each group header and each item's background and content, and adds
    /// grid lines and the insertion mark. Groups and items whose bounds miss the items rectangle or
    /// the clip are skipped. Column headers are drawn afterwards in their own clipped strip along
    /// the top, and a one-pixel border is drawn last. DrawText and PaintedTextBounds use the same
    /// line count, first-lines cut and vertical placement, so the rectangle that PaintedTextBounds
    /// returns matches where DrawText puts the text.
    /// </summary>
    public delegate void BetterListViewDrawItemEventHandler(object sender, BetterListViewDrawItemEventArgs eventArgs);

    public delegate void BetterListViewDrawItemBackgroundEventHandler(object sender, BetterListViewDrawItemBackgroundEventArgs eventArgs);

    public delegate void BetterListViewDrawGroupBackgroundEventHandler(object sender, BetterListViewDrawGroupBackgroundEventArgs eventArgs);

    /// <summary>Data for drawing an item; clearing a Draw... flag before the base call leaves that part out.</summary>
    public class BetterListViewDrawItemEventArgs : EventArgs {

        internal BetterListViewDrawItemEventArgs(Graphics graphics, BetterListViewItem item, BetterListViewItemBounds itemBounds, BetterListViewItemStateInfo itemStateInfo) {
            Graphics = graphics;
            Item = item;
            ItemBounds = itemBounds;
            ItemStateInfo = itemStateInfo;
            DrawText = true;
            DrawImage = true;
            DrawSelection = true;
        }

        public Graphics Graphics { get; private set; }

        public BetterListViewItem Item { get; private set; }

        public BetterListViewItemBounds ItemBounds { get; private set; }

        public BetterListViewItemStateInfo ItemStateInfo { get; private set; }

        public bool DrawText { get; set; }

        public bool DrawImage { get; set; }

        /// <summary>Selection and focus rectangle.</summary>
        public bool DrawSelection { get; set; }
    }

    /// <summary>Data for drawing the background of an item.</summary>
    public class BetterListViewDrawItemBackgroundEventArgs : EventArgs {

        internal BetterListViewDrawItemBackgroundEventArgs(Graphics graphics, BetterListViewItem item, BetterListViewItemBounds itemBounds) {
            Graphics = graphics;
            Item = item;
            ItemBounds = itemBounds;
        }

        public Graphics Graphics { get; private set; }

        public BetterListViewItem Item { get; private set; }

        public BetterListViewItemBounds ItemBounds { get; private set; }
    }

    /// <summary>Data for drawing the control background.</summary>
    public class BetterListViewDrawBackgroundEventArgs : EventArgs {

        internal BetterListViewDrawBackgroundEventArgs(Graphics graphics, Rectangle backgroundBounds) {
            Graphics = graphics;
            BackgroundBounds = backgroundBounds;
        }

        public Graphics Graphics { get; private set; }

        public Rectangle BackgroundBounds { get; private set; }
    }

    /// <summary>Data for drawing a column header.</summary>
    public class BetterListViewDrawColumnHeaderEventArgs : EventArgs {

        internal BetterListViewDrawColumnHeaderEventArgs(Graphics graphics, BetterListViewColumnHeader columnHeader, BetterListViewColumnHeaderBounds columnHeaderBounds) {
            Graphics = graphics;
            ColumnHeader = columnHeader;
            ColumnHeaderBounds = columnHeaderBounds;
        }

        public Graphics Graphics { get; private set; }

        public BetterListViewColumnHeader ColumnHeader { get; private set; }

        public BetterListViewColumnHeaderBounds ColumnHeaderBounds { get; private set; }
    }

    /// <summary>Data for drawing a group header; clearing a Draw... flag before the base call leaves that part out.</summary>
    public class BetterListViewDrawGroupEventArgs : EventArgs {

        internal BetterListViewDrawGroupEventArgs(Graphics graphics, BetterListViewGroup group, BetterListViewGroupBounds groupBounds) {
            Graphics = graphics;
            Group = group;
            GroupBounds = groupBounds;
            DrawExpandButton = true;
            DrawSeparator = true;
        }

        public Graphics Graphics { get; private set; }

        public BetterListViewGroup Group { get; private set; }

        public BetterListViewGroupBounds GroupBounds { get; private set; }

        public bool DrawExpandButton { get; set; }

        /// <summary>The line after the header text.</summary>
        public bool DrawSeparator { get; set; }
    }

    /// <summary>Data for drawing the background of a group header.</summary>
    public class BetterListViewDrawGroupBackgroundEventArgs : EventArgs {

        internal BetterListViewDrawGroupBackgroundEventArgs(Graphics graphics, BetterListViewGroup group, BetterListViewGroupBounds groupBounds) {
            Graphics = graphics;
            Group = group;
            GroupBounds = groupBounds;
        }

        public Graphics Graphics { get; private set; }

        public BetterListViewGroup Group { get; private set; }

        public BetterListViewGroupBounds GroupBounds { get; private set; }
    }

    public partial class BetterListView {

        /// <summary>Raised after the default drawing of each item.</summary>
        public event BetterListViewDrawItemEventHandler DrawItem;

        /// <summary>Raised after the default background of each item.</summary>
        public event BetterListViewDrawItemBackgroundEventHandler DrawItemBackground;

        /// <summary>Raised before each group header is drawn.</summary>
        public event BetterListViewDrawGroupBackgroundEventHandler DrawGroupBackground;

        protected override void OnPaintBackground(PaintEventArgs pevent) {
            // Everything, the background included, is painted in OnPaint.
        }

        protected override void OnPaint(PaintEventArgs e) {
            EnsureLayout();
            Rectangle clip = e.ClipRectangle;
            // The control always invalidates itself whole; a partial repaint (an exposed area) is
            // reported only with optimized invalidation, else the region is empty (everything).
            bool partial = !clip.Contains(ClientRectangle);
            this.invalidationInfo.Region = this.optimizedInvalidation && partial ? Rectangle.Intersect(clip, this.innerRectangle) : Rectangle.Empty;
            DrawingRedrawCore(e.Graphics);
            base.OnPaint(e);
        }

        /// <summary>Paints the whole control: background, groups and items, column headers, border.</summary>
        protected virtual void DrawingRedrawCore(Graphics graphics) {
            EnsureLayout();
            Rectangle inner = this.innerRectangle;
            Rectangle clip = this.invalidationInfo.Region.IsEmpty ? ClientRectangle : this.invalidationInfo.Region;
            OnDrawBackground(new BetterListViewDrawBackgroundEventArgs(graphics, inner));

            GraphicsState state = graphics.Save();
            graphics.SetClip(this.itemsRectangle, CombineMode.Intersect);
            if (!SortedColumnColor.IsEmpty && View == BetterListViewView.Details) {
                // The cells of sorted columns are tinted under the items.
                using (SolidBrush brush = new SolidBrush(SortedColumnColor)) {
                    foreach (BetterListViewSortInfo sortInfo in SortList) {
                        if (sortInfo.ColumnIndex < 0 || sortInfo.ColumnIndex >= Columns.Count) continue;
                        BetterListViewColumnHeaderBounds bounds;
                        if (!this.columnBounds.TryGetValue(Columns[sortInfo.ColumnIndex], out bounds)) continue;
                        foreach (BetterListViewItemBounds row in this.itemBounds.Values) {
                            Rectangle cell = Rectangle.Intersect(row.BoundsOuter, new Rectangle(bounds.BoundsOuter.Left, row.BoundsOuter.Top, bounds.BoundsOuter.Width, row.BoundsOuter.Height));
                            if (cell.IntersectsWith(this.itemsRectangle)) graphics.FillRectangle(brush, cell);
                        }
                    }
                }
            }
            if (this.nothingToShow) DrawEmptyText(graphics);
            foreach (BetterListViewGroup group in this.layoutGroups) {
                BetterListViewGroupBounds bounds = this.groupBounds[group];
                if (!bounds.BoundsOuter.IntersectsWith(this.itemsRectangle) || !bounds.BoundsOuter.IntersectsWith(clip)) continue;
                if (DrawGroupBackground != null) DrawGroupBackground(this, new BetterListViewDrawGroupBackgroundEventArgs(graphics, group, bounds));
                OnDrawGroup(new BetterListViewDrawGroupEventArgs(graphics, group, bounds));
            }
            Point mouse = PointToClient(Control.MousePosition);
            foreach (BetterListViewItem item in this.layoutItems) {
                BetterListViewItemBounds bounds = this.itemBounds[item];
                if (!bounds.BoundsSpacing.IntersectsWith(this.itemsRectangle) || !bounds.BoundsSpacing.IntersectsWith(clip)) continue;
                BetterListViewStates itemState = 0;
                if (bounds.BoundsOuter.Contains(mouse)) itemState |= BetterListViewStates.Hot;
                OnDrawItemBackground(new BetterListViewDrawItemBackgroundEventArgs(graphics, item, bounds));
                OnDrawItem(new BetterListViewDrawItemEventArgs(graphics, item, bounds, new BetterListViewItemStateInfo(itemState)));
            }
            if (GridLines == BetterListViewGridLines.Grid && View == BetterListViewView.Details) DrawGridLines(graphics);
            DrawInsertionMark(graphics);
            graphics.Restore(state);

            if (this.headerVisible) {
                Rectangle header = new Rectangle(inner.Left, inner.Top, inner.Width, this.headerHeight);
                graphics.FillRectangle(SystemBrushes.Control, header);
                graphics.DrawLine(SystemPens.ControlDark, header.Left, header.Bottom - 1, header.Right, header.Bottom - 1);
                state = graphics.Save();
                graphics.SetClip(header, CombineMode.Intersect);
                foreach (BetterListViewColumnHeader column in this.layoutColumns) {
                    OnDrawColumnHeader(new BetterListViewDrawColumnHeaderEventArgs(graphics, column, this.columnBounds[column]));
                }
                DrawColumnDragMark(graphics);   // a dragged header (BetterListView.DragDrop.cs)
                graphics.Restore(state);
            }
            Rectangle client = ClientRectangle;
            if (client.Width > 0 && client.Height > 0) {
                graphics.DrawRectangle(SystemPens.ControlDark, client.Left, client.Top, client.Width - 1, client.Height - 1);
            }
        }

        /// <summary>Fills the back colour and draws the background image.</summary>
        protected virtual void OnDrawBackground(BetterListViewDrawBackgroundEventArgs eventArgs) {
            Graphics graphics = eventArgs.Graphics;
            Rectangle bounds = eventArgs.BackgroundBounds;
            using (SolidBrush brush = new SolidBrush(BackColor)) graphics.FillRectangle(brush, bounds);
            Image image = BackgroundImage;
            if (image == null || bounds.Width <= 0 || bounds.Height <= 0 || BackgroundImageOpacity == 0) return;
            using (ImageAttributes attributes = new ImageAttributes()) {
                if (BackgroundImageOpacity < 255) {
                    ColorMatrix matrix = new ColorMatrix();
                    matrix.Matrix33 = BackgroundImageOpacity / 255f;
                    attributes.SetColorMatrix(matrix);
                }
                GraphicsState state = graphics.Save();
                graphics.SetClip(bounds, CombineMode.Intersect);
                Size size = image.Size;
                switch (BackgroundImageLayout) {
                    case ImageLayout.Tile:
                        for (int y = bounds.Top; y < bounds.Bottom; y += size.Height) {
                            for (int x = bounds.Left; x < bounds.Right; x += size.Width) {
                                DrawBackgroundImage(graphics, image, new Rectangle(x, y, size.Width, size.Height), attributes);
                            }
                        }
                        break;
                    case ImageLayout.Stretch:
                        DrawBackgroundImage(graphics, image, bounds, attributes);
                        break;
                    case ImageLayout.Zoom:
                        double scale = Math.Min((double)bounds.Width / size.Width, (double)bounds.Height / size.Height);
                        Size zoomed = new Size((int)(size.Width * scale), (int)(size.Height * scale));
                        DrawBackgroundImage(graphics, image, new Rectangle(bounds.Left + (bounds.Width - zoomed.Width) / 2, bounds.Top + (bounds.Height - zoomed.Height) / 2, zoomed.Width, zoomed.Height), attributes);
                        break;
                    case ImageLayout.Center:
                        DrawBackgroundImage(graphics, image, new Rectangle(bounds.Left + (bounds.Width - size.Width) / 2, bounds.Top + (bounds.Height - size.Height) / 2, size.Width, size.Height), attributes);
                        break;
                    default:
                        DrawBackgroundImage(graphics, image, AlignRectangle(bounds, size, BackgroundImageAlignment), attributes);
                        break;
                }
                graphics.Restore(state);
            }
        }

        /// <summary>Draws the default column header: its image and text, and a divider on the right.</summary>
        protected virtual void OnDrawColumnHeader(BetterListViewDrawColumnHeaderEventArgs eventArgs) {
            Graphics graphics = eventArgs.Graphics;
            BetterListViewColumnHeader column = eventArgs.ColumnHeader;
            BetterListViewColumnHeaderBounds bounds = eventArgs.ColumnHeaderBounds;
            Rectangle outer = bounds.BoundsOuter;
            graphics.DrawLine(SystemPens.ControlDark, outer.Right - 1, outer.Top + 2, outer.Right - 1, outer.Bottom - 3);
            if (column.Image != null && !bounds.BoundsImage.IsEmpty) graphics.DrawImage(column.Image, bounds.BoundsImage);
            // A sorted column shows a small triangle at the top centre (pointing up when ascending).
            foreach (BetterListViewSortInfo sortInfo in SortList) {
                if (sortInfo.ColumnIndex != column.Index) continue;
                int middle = outer.Left + outer.Width / 2;
                int top = outer.Top + 1;
                Point[] glyph = sortInfo.OrderAscending
                    ? new[] { new Point(middle - 4, top + 4), new Point(middle + 4, top + 4), new Point(middle, top) }
                    : new[] { new Point(middle - 4, top), new Point(middle + 4, top), new Point(middle, top + 4) };
                graphics.FillPolygon(SystemBrushes.ControlDark, glyph);
            }
            DrawText(graphics, column.Text, column.Font, ForeColor, bounds.BoundsText, column.AlignHorizontal, column.AlignVertical, column.TextTrimming, ColumnTextLines(column), true, false);
        }

        /// <summary>Draws the default group header: expand button, image, text and separator.</summary>
        protected virtual void OnDrawGroup(BetterListViewDrawGroupEventArgs eventArgs) {
            Graphics graphics = eventArgs.Graphics;
            BetterListViewGroup group = eventArgs.Group;
            BetterListViewGroupBounds bounds = eventArgs.GroupBounds;
            // With DisplayHighlight the header under the mouse is highlighted; a focused header has a focus rectangle.
            if ((GroupHeaderBehavior & BetterListViewGroupHeaderBehavior.DisplayHighlight) != 0 && bounds.BoundsOuter.Contains(PointToClient(Control.MousePosition))) {
                using (SolidBrush brush = new SolidBrush(Color.FromArgb(40, SystemColors.Highlight))) graphics.FillRectangle(brush, bounds.BoundsSelection);
            }
            if (Focused && ReferenceEquals(FocusedGroup, group)) ControlPaint.DrawFocusRectangle(graphics, bounds.BoundsSelection);
            if (eventArgs.DrawExpandButton && !bounds.BoundsExpandButton.IsEmpty) DrawExpandButton(graphics, bounds.BoundsExpandButton, group.IsExpanded);
            if (group.Image != null && !bounds.BoundsImage.IsEmpty) graphics.DrawImage(group.Image, bounds.BoundsImage);
            using (StringFormat format = CreateStringFormat(TextAlignmentHorizontal.Left, TextAlignmentVertical.Middle, TextTrimming.EllipsisCharacter, 1, false))
            using (SolidBrush brush = new SolidBrush(group.ForeColor)) {
                graphics.DrawString(group.Header, group.Font, brush, bounds.BoundsText, format);
            }
            if (eventArgs.DrawSeparator) {
                int left = bounds.BoundsText.Right + 2 * Gap;
                int middle = bounds.BoundsInner.Top + bounds.BoundsInner.Height / 2;
                if (left < bounds.BoundsInner.Right) graphics.DrawLine(SystemPens.ControlDark, left, middle, bounds.BoundsInner.Right, middle);
            }
        }

        /// <summary>Fills the item's own back colour, then raises DrawItemBackground.</summary>
        protected virtual void OnDrawItemBackground(BetterListViewDrawItemBackgroundEventArgs eventArgs) {
            Color backColor = eventArgs.Item.BackColor;
            if (!backColor.IsEmpty) {
                using (SolidBrush brush = new SolidBrush(backColor)) eventArgs.Graphics.FillRectangle(brush, eventArgs.ItemBounds.BoundsOuter);
            }
            if (DrawItemBackground != null) DrawItemBackground(this, eventArgs);
        }

        /// <summary>Draws the item (selection, expand button, check boxes, images, texts), then raises DrawItem.</summary>
        protected virtual void OnDrawItem(BetterListViewDrawItemEventArgs eventArgs) {
            Graphics graphics = eventArgs.Graphics;
            BetterListViewItem item = eventArgs.Item;
            BetterListViewItemBounds bounds = eventArgs.ItemBounds;
            bool focused = Focused;
            if (eventArgs.DrawSelection && item.Selected && (focused || !HideSelection || HideSelectionMode == BetterListViewHideSelectionMode.Keep)) {
                Color color = focused ? SystemColors.Highlight : SystemColors.ControlDark;
                using (SolidBrush brush = new SolidBrush(Color.FromArgb(80, color))) graphics.FillRectangle(brush, bounds.BoundsSelection);
                using (Pen pen = new Pen(color)) graphics.DrawRectangle(pen, bounds.BoundsSelection.Left, bounds.BoundsSelection.Top, bounds.BoundsSelection.Width - 1, bounds.BoundsSelection.Height - 1);
            }
            if (eventArgs.DrawSelection && focused && item.Focused && bounds.BoundsSelection.Width > 0) ControlPaint.DrawFocusRectangle(graphics, bounds.BoundsSelection);
            if (!bounds.BoundsExpandButton.IsEmpty) DrawExpandButton(graphics, bounds.BoundsExpandButton, item.IsExpanded);
            if (!bounds.BoundsCheckBox.IsEmpty) DrawCheckBox(graphics, bounds.BoundsCheckBox, item.CheckBoxAppearance == BetterListViewCheckBoxAppearance.RadioButton, item.CheckState, true);
            bool tiles = View == BetterListViewView.Tiles;
            for (int index = 0; index < bounds.SubItemBounds.Count; index++) {
                if (index >= item.SubItems.Count) break;
                BetterListViewSubItem subItem = item.SubItems[index];
                BetterListViewSubItemBounds subItemBounds = bounds.SubItemBounds[index];
                if (index > 0 && !subItemBounds.BoundsCheckBox.IsEmpty) {
                    DrawCheckBox(graphics, subItemBounds.BoundsCheckBox, subItem.CheckBoxAppearance == BetterListViewCheckBoxAppearance.RadioButton, subItem.Checked ? CheckState.Checked : CheckState.Unchecked, subItem.CheckEnabled);
                }
                if (eventArgs.DrawImage && subItem.Image != null && !subItemBounds.BoundsImage.IsEmpty) DrawItemImage(graphics, subItem.Image, subItemBounds.BoundsImage);
                Rectangle area = subItemBounds.BoundsTextArea;
                if (!eventArgs.DrawText || area.Width <= 0 || area.Height <= 0) continue;
                // Text of a tile after the first line is the sub-item's, in a paler colour.
                Color foreColor = tiles && index > 0 ? SystemColors.GrayText : subItem.ForeColor;
                DrawText(graphics, subItem.DisplayText, subItem.Font, foreColor, area, TextAlignHorizontal(subItem), TextAlignVertical(subItem), subItem.TextTrimming, tiles ? 1 : subItem.MaximumTextLines, subItem.TextWrapping != BetterListViewTextWrapping.None, subItem.HotkeyPrefix);
            }
            if (DrawItem != null) DrawItem(this, eventArgs);
        }

        private void DrawEmptyText(Graphics graphics) {
            BetterListViewEmptyText emptyText = EmptyText;
            if (emptyText == null || string.IsNullOrEmpty(emptyText.Text)) return;
            Rectangle bounds = Rectangle.Inflate(this.itemsRectangle, -8, -8);
            using (StringFormat format = CreateStringFormat(TextAlignmentHorizontal.Center, TextAlignmentVertical.Middle, TextTrimming.EllipsisWord, 0, false))
            using (SolidBrush brush = new SolidBrush(emptyText.Color.IsEmpty ? SystemColors.GrayText : emptyText.Color)) {
                graphics.DrawString(emptyText.Text, emptyText.Font ?? Font, brush, bounds, format);
            }
        }

        private void DrawGridLines(Graphics graphics) {
            if (this.layoutItems.Count == 0) return;
            int bottom = this.itemsRectangle.Top;
            foreach (BetterListViewItem item in this.layoutItems) {
                Rectangle outer = this.itemBounds[item].BoundsSpacing;
                graphics.DrawLine(SystemPens.ControlLight, outer.Left, outer.Bottom - 1, outer.Right, outer.Bottom - 1);
                bottom = Math.Max(bottom, outer.Bottom);
            }
            foreach (BetterListViewColumnHeader column in this.layoutColumns) {
                int x = this.columnBounds[column].BoundsOuter.Right - 1;
                graphics.DrawLine(SystemPens.ControlLight, x, this.itemsRectangle.Top, x, bottom);
            }
        }

        // The insertion mark: a line before or after an item, or a frame around an item or group.
        private void DrawInsertionMark(Graphics graphics) {
            BetterListViewInsertionMark mark = DragInsertionMark ?? InsertionMark;   // while items are dragged: where they go (BetterListView.DragDrop.cs)
            if (mark == null || mark.Location == null || mark.Location.Address == null) return;
            BetterListViewAddress address = mark.Location.Address;
            Rectangle outer;
            int level = 0;
            if (address.Item != null) {
                BetterListViewItemBounds bounds = GetBounds(address.Item);
                if (bounds == null) return;
                outer = bounds.BoundsOuter;
                level = address.Item.Level;
            }
            else if (address.Group != null) {
                BetterListViewGroupBounds bounds = GetBounds(address.Group);
                if (bounds == null) return;
                outer = bounds.BoundsOuter;
            }
            else {
                return;
            }
            Color color = !mark.Enabled ? SystemColors.GrayText : mark.Color.IsEmpty ? SystemColors.HotTrack : mark.Color;
            if (mark.Location.Level >= 0) level = mark.Location.Level;
            int indent = Indent >= 0 ? Indent : DefaultIndent;
            int left = outer.Left + (View == BetterListViewView.Details ? level * indent : 0) + mark.Location.Offset;
            using (Pen pen = new Pen(color, 2f)) {
                switch (mark.Location.DropPart) {
                    case BetterListViewDropPart.Item:
                        graphics.DrawRectangle(pen, left + 1, outer.Top + 1, Math.Max(0, outer.Right - left - 2), Math.Max(0, outer.Height - 2));
                        break;
                    case BetterListViewDropPart.AfterItem:
                        graphics.DrawLine(pen, left, outer.Bottom - 1, outer.Right, outer.Bottom - 1);
                        break;
                    default:
                        graphics.DrawLine(pen, left, outer.Top + 1, outer.Right, outer.Top + 1);
                        break;
                }
            }
        }

        private static void DrawBackgroundImage(Graphics graphics, Image image, Rectangle destination, ImageAttributes attributes) {
            graphics.DrawImage(image, destination, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, attributes);
        }

        private static Rectangle AlignRectangle(Rectangle bounds, Size size, ContentAlignment alignment) {
            int x = bounds.Left;
            int y = bounds.Top;
            if ((alignment & (ContentAlignment.TopCenter | ContentAlignment.MiddleCenter | ContentAlignment.BottomCenter)) != 0) x += (bounds.Width - size.Width) / 2;
            else if ((alignment & (ContentAlignment.TopRight | ContentAlignment.MiddleRight | ContentAlignment.BottomRight)) != 0) x += bounds.Width - size.Width;
            if ((alignment & (ContentAlignment.MiddleLeft | ContentAlignment.MiddleCenter | ContentAlignment.MiddleRight)) != 0) y += (bounds.Height - size.Height) / 2;
            else if ((alignment & (ContentAlignment.BottomLeft | ContentAlignment.BottomCenter | ContentAlignment.BottomRight)) != 0) y += bounds.Height - size.Height;
            return new Rectangle(x, y, size.Width, size.Height);
        }

        // The image scaled into its bounds, with the thumbnail border of the current layout around it.
        private void DrawItemImage(Graphics graphics, Image image, Rectangle bounds) {
            graphics.DrawImage(image, bounds);
            BetterListViewLayoutItems layout = LayoutItemsCurrent;
            int thickness = layout.ImageBorderThickness;
            if (layout.ImageBorderType == ImageBorderType.None || thickness <= 0) return;
            Padding padding = Painter.GetBorderPadding(layout.ImageBorderType, thickness);
            Rectangle frame = new Rectangle(bounds.Left - padding.Left, bounds.Top - padding.Top, bounds.Width + padding.Horizontal, bounds.Height + padding.Vertical);
            // A plain frame: lighter outside, darker next to the image.
            for (int step = 0; step < thickness; step++) {
                int alpha = 40 + 120 * (step + 1) / thickness;
                using (Pen pen = new Pen(Color.FromArgb(alpha, Color.Gray))) {
                    graphics.DrawRectangle(pen, frame.Left + step, frame.Top + step, frame.Width - 1 - 2 * step, frame.Height - 1 - 2 * step);
                }
            }
        }

        private static void DrawExpandButton(Graphics graphics, Rectangle slot, bool expanded) {
            Rectangle box = new Rectangle(slot.Left + (slot.Width - 9) / 2, slot.Top + (slot.Height - 9) / 2, 8, 8);
            graphics.FillRectangle(SystemBrushes.Window, box);
            graphics.DrawRectangle(SystemPens.ControlDark, box);
            int middleY = box.Top + 4;
            int middleX = box.Left + 4;
            graphics.DrawLine(SystemPens.ControlText, box.Left + 2, middleY, box.Right - 2, middleY);
            if (!expanded) graphics.DrawLine(SystemPens.ControlText, middleX, box.Top + 2, middleX, box.Bottom - 2);
        }

        private static void DrawCheckBox(Graphics graphics, Rectangle bounds, bool radio, CheckState checkState, bool enabled) {
            Brush back = enabled ? SystemBrushes.Window : SystemBrushes.Control;
            Pen border = enabled ? SystemPens.ControlDarkDark : SystemPens.ControlDark;
            Color markColor = enabled ? SystemColors.ControlText : SystemColors.GrayText;
            Rectangle box = new Rectangle(bounds.Left, bounds.Top, bounds.Width - 1, bounds.Height - 1);
            SmoothingMode smoothing = graphics.SmoothingMode;
            if (radio) {
                graphics.SmoothingMode = SmoothingMode.AntiAlias;
                graphics.FillEllipse(back, box);
                graphics.DrawEllipse(border, box);
                if (checkState != CheckState.Unchecked) {
                    using (SolidBrush brush = new SolidBrush(markColor)) graphics.FillEllipse(brush, Rectangle.Inflate(box, -3, -3));
                }
                graphics.SmoothingMode = smoothing;
                return;
            }
            graphics.FillRectangle(back, box);
            graphics.DrawRectangle(border, box);
            if (checkState == CheckState.Checked) {
                using (Pen pen = new Pen(markColor, 2f)) {
                    graphics.DrawLines(pen, new[] { new Point(box.Left + 3, box.Top + 6), new Point(box.Left + 5, box.Top + 9), new Point(box.Left + 10, box.Top + 3) });
                }
            }
            else if (checkState == CheckState.Indeterminate) {
                using (SolidBrush brush = new SolidBrush(markColor)) graphics.FillRectangle(brush, Rectangle.Inflate(box, -3, -3));
            }
        }

        // Text is centred below the image in the LargeIcon and Thumbnails views, else aligned as the sub-item says.
        private TextAlignmentHorizontal TextAlignHorizontal(BetterListViewSubItem subItem) {
            return View == BetterListViewView.LargeIcon || View == BetterListViewView.Thumbnails ? TextAlignmentHorizontal.Center : subItem.AlignHorizontal;
        }

        private TextAlignmentVertical TextAlignVertical(BetterListViewSubItem subItem) {
            return View == BetterListViewView.LargeIcon || View == BetterListViewView.Thumbnails ? TextAlignmentVertical.Top : subItem.AlignVertical;
        }

        // Where the painted text of a sub-item lies in its text area (see OnDrawItem).
        internal Rectangle PaintedTextBounds(BetterListViewSubItem subItem, Rectangle area) {
            int lines = View == BetterListViewView.Tiles ? 1 : subItem.MaximumTextLines;
            return PaintedTextBounds(subItem.DisplayText, subItem.Font, area, TextAlignHorizontal(subItem), TextAlignVertical(subItem), lines, subItem.TextWrapping != BetterListViewTextWrapping.None, subItem.HotkeyPrefix);
        }

        // Where DrawText puts the text: the same lines, measured and aligned in the bounds.
        private static Rectangle PaintedTextBounds(string text, Font font, Rectangle bounds, TextAlignmentHorizontal alignHorizontal, TextAlignmentVertical alignVertical, int maximumLines, bool wrap, bool hotkeyPrefix) {
            if (string.IsNullOrEmpty(text) || bounds.Width <= 0 || bounds.Height <= 0) return Rectangle.Empty;
            int lineHeight = MeasureLineHeight(font);
            int lines = Math.Max(1, Math.Min(maximumLines, bounds.Height / lineHeight));
            wrap = wrap && lines > 1;
            string shownText = FirstLines(text, lines);
            string[] shown = shownText.Split('\n');
            int height = (wrap ? lines : shown.Length) * lineHeight;
            int spare = bounds.Height - height;
            int top = bounds.Top + (alignVertical == TextAlignmentVertical.Top ? 0 : alignVertical == TextAlignmentVertical.Bottom ? spare : spare / 2);
            Size size;
            using (StringFormat format = CreateStringFormat(TextAlignmentHorizontal.Left, TextAlignmentVertical.Top, TextTrimming.None, 0, hotkeyPrefix)) {
                if (wrap) {
                    SizeF measured = measureGraphics.MeasureString(shownText, font, bounds.Width, format);
                    size = new Size(Math.Min(bounds.Width, (int)Math.Ceiling(measured.Width)), Math.Min(height, (int)Math.Ceiling(measured.Height)));
                    top += alignVertical == TextAlignmentVertical.Top ? 0 : alignVertical == TextAlignmentVertical.Bottom ? height - size.Height : (height - size.Height) / 2;
                }
                else {
                    format.FormatFlags |= StringFormatFlags.NoWrap;
                    int width = 0;
                    foreach (string line in shown) {
                        width = Math.Max(width, (int)Math.Ceiling(measureGraphics.MeasureString(line.TrimEnd('\r'), font, new PointF(0, 0), format).Width));
                    }
                    size = new Size(Math.Min(bounds.Width, width), height);
                }
            }
            int left = bounds.Left + (alignHorizontal == TextAlignmentHorizontal.Center ? (bounds.Width - size.Width) / 2 : alignHorizontal == TextAlignmentHorizontal.Right ? bounds.Width - size.Width : 0);
            return new Rectangle(left, top, size.Width, size.Height);
        }

        // Draws up to the given number of lines of text (as many as the bounds hold), aligned in the
        // bounds. Wrapped text goes in one box whose last line is trimmed; text that does not wrap is
        // drawn line by line, each line trimmed on its own (or clipped, without trimming). Each box is
        // a few pixels taller than its lines, in the same place, so that GDI+ clips no stroke that
        // reaches past them (underscores, descenders).
        private static void DrawText(Graphics graphics, string text, Font font, Color color, Rectangle bounds, TextAlignmentHorizontal alignHorizontal, TextAlignmentVertical alignVertical, TextTrimming trimming, int maximumLines, bool wrap, bool hotkeyPrefix) {
            if (string.IsNullOrEmpty(text) || bounds.Width <= 0) return;
            int lineHeight = MeasureLineHeight(font);
            if (font.Underline) {
                // Mono's GDI+ leaves the underline out; it is drawn here under a one-line text.
                Rectangle painted = PaintedTextBounds(text, font, bounds, alignHorizontal, alignVertical, maximumLines, wrap, hotkeyPrefix);
                if (painted.Height <= lineHeight) {
                    using (Pen pen = new Pen(color)) graphics.DrawLine(pen, painted.Left + 1, painted.Top + lineHeight * 4 / 5, painted.Right - 2, painted.Top + lineHeight * 4 / 5);
                }
            }
            int lines = Math.Max(1, Math.Min(maximumLines, bounds.Height / lineHeight));
            wrap = wrap && lines > 1;
            string shownText = FirstLines(text, lines);
            string[] shown = shownText.Split('\n');
            int height = (wrap ? lines : shown.Length) * lineHeight;
            int spare = bounds.Height - height;
            int top = bounds.Top + (alignVertical == TextAlignmentVertical.Top ? 0 : alignVertical == TextAlignmentVertical.Bottom ? spare : spare / 2);
            const int overhang = 3;
            using (StringFormat format = CreateStringFormat(alignHorizontal, alignVertical, trimming, 0, hotkeyPrefix))
            using (SolidBrush brush = new SolidBrush(color)) {
                format.FormatFlags |= trimming == TextTrimming.None && !wrap ? StringFormatFlags.NoWrap : StringFormatFlags.LineLimit;
                if (wrap) {
                    int above = alignVertical == TextAlignmentVertical.Top ? 0 : alignVertical == TextAlignmentVertical.Bottom ? 2 * overhang : overhang;
                    graphics.DrawString(shownText, font, brush, new Rectangle(bounds.Left, top - above, bounds.Width, height + 2 * overhang), format);
                    return;
                }
                format.LineAlignment = StringAlignment.Center;
                for (int line = 0; line < shown.Length; line++) {
                    graphics.DrawString(shown[line].TrimEnd('\r'), font, brush, new Rectangle(bounds.Left, top + line * lineHeight - overhang, bounds.Width, lineHeight + 2 * overhang), format);
                }
            }
        }

        // The text up to its given number of lines (at least one).
        private static string FirstLines(string text, int lines) {
            if (string.IsNullOrEmpty(text)) return string.Empty;
            int end = -1;
            for (int line = 0; line < Math.Max(1, lines); line++) {
                end = text.IndexOf('\n', end + 1);
                if (end < 0) return text;
            }
            return text.Substring(0, end).TrimEnd('\r');
        }

        private static StringFormat CreateStringFormat(TextAlignmentHorizontal alignHorizontal, TextAlignmentVertical alignVertical, TextTrimming trimming, int lines, bool hotkeyPrefix) {
            StringFormat format = new StringFormat(StringFormat.GenericDefault);
            format.Alignment = alignHorizontal == TextAlignmentHorizontal.Center ? StringAlignment.Center : alignHorizontal == TextAlignmentHorizontal.Right ? StringAlignment.Far : StringAlignment.Near;
            format.LineAlignment = alignVertical == TextAlignmentVertical.Top ? StringAlignment.Near : alignVertical == TextAlignmentVertical.Bottom ? StringAlignment.Far : StringAlignment.Center;
            format.Trimming = (StringTrimming)trimming;
            format.HotkeyPrefix = hotkeyPrefix ? System.Drawing.Text.HotkeyPrefix.Show : System.Drawing.Text.HotkeyPrefix.None;
            if (lines == 1) format.FormatFlags |= StringFormatFlags.NoWrap;
            return format;
        }
    }
}
