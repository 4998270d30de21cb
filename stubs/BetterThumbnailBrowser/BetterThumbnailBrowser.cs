// Stand-in for the thumbnail browser library: only what the Samples Explorer calls.

using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

namespace ComponentOwl.BetterThumbnailBrowser {
    /// <summary>
    /// Shows its items as a grid of thumbnails (an image frame, the text below it), lets the user
    /// choose one with the mouse, and loads the items through its loading provider.
    /// </summary>
    public class BetterThumbnailBrowser : ScrollableControl {
        private static readonly Size ImageSize = new Size(112, 84);
        private static readonly Size CellSize = new Size(128, 128);

        private readonly ItemCollection items;
        private BetterThumbnailBrowserItem selectedItem;
        private bool loadingPending;

        public BetterThumbnailBrowser() {
            items = new ItemCollection(this);
            AutoScroll = true;
            DoubleBuffered = true;
            ResizeRedraw = true;
            BackColor = SystemColors.Window;
        }

        public Collection<BetterThumbnailBrowserItem> Items {
            get { return items; }
        }

        /// <summary>
        /// The item the user chose last with the mouse, or null.
        /// </summary>
        public BetterThumbnailBrowserItem SelectedItem {
            get { return selectedItem; }
        }

        public event EventHandler SelectedItemChanged;

        /// <summary>
        /// Set by the <see cref="CustomLoadingProvider"/> constructor.
        /// </summary>
        internal CustomLoadingProvider LoadingProvider { get; set; }

        /// <summary>
        /// Loads the present items, one after another: each one off the UI thread, then on it. Returns at once;
        /// when the control has no window yet, loading starts when it gets one.
        /// </summary>
        public void StartLoading() {
            if (!IsHandleCreated) {
                loadingPending = true;
                return;
            }

            CustomLoadingProvider provider = LoadingProvider;
            List<BetterThumbnailBrowserItem> itemsToLoad = new List<BetterThumbnailBrowserItem>(items);
            Thread thread = new Thread(() => {
                foreach (BetterThumbnailBrowserItem item in itemsToLoad) {
                    ILoadingProviderData data;
                    provider.RunLoadItemAsync(item, ImageSize, out data);

                    try {
                        Invoke((MethodInvoker) (() => LoadItemSync(provider, item, data)));
                    }
                    catch (ObjectDisposedException) {
                        return;
                    }
                    catch (InvalidOperationException) {
                        // The window is gone.
                        return;
                    }
                }
            });
            thread.IsBackground = true;
            thread.Start();
        }

        private void LoadItemSync(CustomLoadingProvider provider, BetterThumbnailBrowserItem item, ILoadingProviderData data) {
            try {
                provider.RunLoadItemSync(item, data);
            }
            catch (Exception exception) {
                // Reported like any exception on the UI thread; loading goes on with the next item.
                Application.OnThreadException(exception);
            }

            Invalidate();
        }

        protected override void OnHandleCreated(EventArgs e) {
            base.OnHandleCreated(e);

            if (loadingPending) {
                loadingPending = false;
                StartLoading();
            }
        }

        private int Columns {
            get { return Math.Max(1, ClientSize.Width / CellSize.Width); }
        }

        private Rectangle GetCellBounds(int index) {
            return new Rectangle(
                AutoScrollPosition.X + index % Columns * CellSize.Width,
                AutoScrollPosition.Y + index / Columns * CellSize.Height,
                CellSize.Width, CellSize.Height);
        }

        private void UpdateLayout() {
            AutoScrollMinSize = new Size(0, (items.Count + Columns - 1) / Columns * CellSize.Height);
            Invalidate();
        }

        protected override void OnResize(EventArgs e) {
            base.OnResize(e);
            UpdateLayout();
        }

        protected override void OnPaint(PaintEventArgs e) {
            base.OnPaint(e);

            for (int index = 0; index < items.Count; index++) {
                Rectangle cell = GetCellBounds(index);
                if (!cell.IntersectsWith(e.ClipRectangle))
                    continue;

                BetterThumbnailBrowserItem item = items[index];
                bool selected = item == selectedItem;
                Rectangle inner = Rectangle.Inflate(cell, -4, -4);
                if (selected)
                    e.Graphics.FillRectangle(SystemBrushes.Highlight, inner);

                Rectangle imageBounds = new Rectangle(inner.X + (inner.Width - ImageSize.Width) / 2, inner.Y + 4, ImageSize.Width, ImageSize.Height);
                e.Graphics.FillRectangle(SystemBrushes.Control, imageBounds);
                e.Graphics.DrawRectangle(SystemPens.ControlDark, imageBounds);

                Rectangle textBounds = Rectangle.FromLTRB(inner.Left, imageBounds.Bottom + 2, inner.Right, inner.Bottom);
                TextRenderer.DrawText(e.Graphics, item.Text, Font, textBounds,
                    selected ? SystemColors.HighlightText : ForeColor,
                    TextFormatFlags.HorizontalCenter | TextFormatFlags.WordBreak | TextFormatFlags.EndEllipsis);
            }
        }

        protected override void OnMouseDown(MouseEventArgs e) {
            base.OnMouseDown(e);
            Focus();

            for (int index = 0; index < items.Count; index++) {
                if (GetCellBounds(index).Contains(e.Location)) {
                    if (items[index] != selectedItem) {
                        selectedItem = items[index];
                        Invalidate();
                        if (SelectedItemChanged != null)
                            SelectedItemChanged(this, EventArgs.Empty);
                    }

                    return;
                }
            }
        }

        /// <summary>
        /// Lays the browser out again whenever an item is added.
        /// </summary>
        private sealed class ItemCollection : Collection<BetterThumbnailBrowserItem> {
            private readonly BetterThumbnailBrowser owner;

            public ItemCollection(BetterThumbnailBrowser owner) {
                this.owner = owner;
            }

            protected override void InsertItem(int index, BetterThumbnailBrowserItem item) {
                base.InsertItem(index, item);
                owner.UpdateLayout();
            }
        }
    }
}
