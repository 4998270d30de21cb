/*
 * Extends the list view with two behaviours: a double-click on a group header toggles that group,
 * and in Details view each item is painted over after the default drawing. The painting looks up
 * each cell's column type through TaskListViewColumnHeader and checks the sub-item's Key. A
 * TaskPriority key in a priority cell gets a coloured bar with a label, and a short key in a
 * percentage cell gets a progress bar; all other cells keep the default look. MixColors supplies
 * the pale bar colours.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp {
    internal sealed class TaskListView : BetterListView {

        protected override void OnDoubleClick(EventArgs eventArgs) {
            BetterListViewHitTestInfo hitTest = HitTest();

            // Only hits whose locations include the group flag toggle expansion; the base handler
            // still runs afterwards for every double-click.
            if ((hitTest.Locations & BetterListViewHitTestLocations.Group) == BetterListViewHitTestLocations.Group) {
                BetterListViewGroup group = hitTest.Group;
                group.IsExpanded = !group.IsExpanded;
            }

            base.OnDoubleClick(eventArgs);
        }

        protected override void OnDrawItem(BetterListViewDrawItemEventArgs eventArgs) {
            // The base drawing runs first, so the custom bars are painted on top of the default
            // cell content.
            base.OnDrawItem(eventArgs);
            if (this.View != BetterListViewView.Details) {
                return; // can not set foreground color on cells at the moment
            }

            Graphics gfx = eventArgs.Graphics;

            foreach (BetterListViewSubItem subItem in eventArgs.Item.SubItems) {
                // Sub-items beyond the last column have no header to look up and are not drawn.
                if (subItem.Index >= this.Columns.Count) {
                    break;
                }
                Rectangle bounds = eventArgs.ItemBounds.SubItemBounds[subItem.Index].BoundsInner;
                // Cells with zero or negative size are skipped.
                if (bounds.Width <= 0 || bounds.Height <= 0) {
                    continue;
                }

                // Custom color drawing: Task Priority
                // Custom drawing: Percent Done

                switch (((TaskListViewColumnHeader)Columns[subItem.Index]).ColumnType) {

                    case TaskListViewColumnType.Priority: {

                            // Draw custom images of task's priority:

                            if (bounds.Width <= 9 || bounds.Height <= 3 || !(subItem.Key is TaskPriority)) {
                                continue;
                            }

                            TaskPriority priority = (TaskPriority)subItem.Key;


                            // Select a color for the bar:

                            Color colorBar;
                            // Each priority colour is a light tint over white; for example,
                            // MixColors(Color.Red, Color.White, 64) gives (255, 191, 191).
                            switch (priority) {
                                case TaskPriority.None:
                                    colorBar = Color.Empty;
                                    break;
                                case TaskPriority.Low:
                                    colorBar = MixColors(Color.Green, Color.White, 64);
                                    break;
                                case TaskPriority.Medium:
                                    colorBar = MixColors(Color.Blue, Color.White, 64);
                                    break;
                                case TaskPriority.High:
                                    colorBar = MixColors(Color.Gold, Color.White, 64);
                                    break;
                                case TaskPriority.Urgent:
                                    colorBar = MixColors(Color.Red, Color.White, 64);
                                    break;
                                default:
                                    throw new ApplicationException(string.Format("Unknown task priority: '{0}'.", priority));
                            }


                            // Draw bar, file the top part with gradient:

                            if (!colorBar.IsEmpty) {
                                // Example bar geometry: inner bounds of 64 x 18 give bar1Width 64
                                // and a height of 12, placed 4 px in and 3 px down, with a width
                                // of 64 - 9 = 55. In wide cells the bar is capped at 105 px and
                                // centred.
                                int bar1Width = Math.Min(bounds.Width, 105);
                                int bar1Height = bounds.Height * 2 / 3;
                                bounds = new Rectangle(
                                    bounds.Left + 4 + ((bounds.Width - bar1Width) >> 1), bounds.Top + ((bounds.Height - bar1Height) >> 1), bar1Width - 9, bar1Height
                                );

                                // The top half gets a vertical gradient from the window colour to
                                // the midpoint of the bar colour and the window colour; the bottom
                                // half is filled with the solid bar colour.
                                Rectangle bar1Top = new Rectangle(bounds.Left, bounds.Top, bounds.Width, bounds.Height >> 1);
                                Brush brush1Top = new LinearGradientBrush(
                                    bar1Top, SystemColors.Window,
                                    Color.FromArgb(colorBar.A, (colorBar.R + SystemColors.Window.R) >> 1, (colorBar.G + SystemColors.Window.G) >> 1, (colorBar.B + SystemColors.Window.B) >> 1),
                                    LinearGradientMode.Vertical
                                );
                                gfx.FillRectangle(brush1Top, bar1Top);

                                Rectangle bar1Bottom = new Rectangle(bounds.Left, bar1Top.Bottom, bounds.Width, bounds.Height - bar1Top.Height);
                                Brush brush1Bottom = new SolidBrush(colorBar);
                                gfx.FillRectangle(brush1Bottom, bar1Bottom);

                                // The border uses the bar colour with each channel cut to two
                                // thirds, so (255, 191, 191) gives (170, 127, 127).
                                Pen pen1 = new Pen(Color.FromArgb(colorBar.A, colorBar.R * 2 / 3, colorBar.G * 2 / 3, colorBar.B * 2 / 3));
                                gfx.DrawRectangle(pen1, bounds);

                                brush1Top.Dispose();
                                brush1Bottom.Dispose();
                                pen1.Dispose();
                            }

                            // Cover the visible part with text:

                            Color colorText;
                            string text;
                            switch (priority) {
                                case TaskPriority.None:
                                    colorText = Color.Empty;
                                    text = null;
                                    break;
                                case TaskPriority.Low:
                                    colorText = Color.DarkGreen;
                                    text = @"Low";
                                    break;
                                case TaskPriority.Medium:
                                    colorText = Color.DarkBlue;
                                    text = @"Medium";
                                    break;
                                case TaskPriority.High:
                                    colorText = Color.DarkGoldenrod;
                                    text = @"High";
                                    break;
                                case TaskPriority.Urgent:
                                    colorText = Color.Red;
                                    text = @"Urgent";
                                    break;
                                default:
                                    throw new ApplicationException(string.Format("Unknown task priority: '{0}'.", priority));
                            }

                            // Priority None draws neither a bar nor a label.
                            if (text == null) {
                                continue;
                            }

                            Size textSize = Size.Ceiling(gfx.MeasureString(text, subItem.Font));
                            Brush brushText = new SolidBrush(colorText);

                            // The label is centred on the bar and clipped to it, so that long text
                            // in a narrow cell stays inside the bar; the previous clip is restored
                            // for the cells that follow.
                            Region regionClip = gfx.Clip;
                            gfx.IntersectClip(bounds);
                            gfx.DrawString(
                                text, subItem.Font, brushText,
                                bounds.Left + ((bounds.Width - textSize.Width) >> 1),
                                bounds.Top + ((bounds.Height - textSize.Height) >> 1)
                            );
                            gfx.Clip = regionClip;

                            // Dispose GDI objects:
                            brushText.Dispose();

                            continue;
                        }
                    case TaskListViewColumnType.PercentDone: {

                            // The cell needs room for the border and a short Key; any other cell
                            // keeps the default drawing.
                            if (bounds.Width <= 4 || bounds.Height <= 4 || !(subItem.Key is short)) {
                                continue;
                            }

                            // The bar is at most 16 px tall, centred vertically and 2 px narrower
                            // than the cell.
                            int barHeight = Math.Min(16, bounds.Height);
                            Rectangle bar2 = new Rectangle(bounds.Left, bounds.Top + ((bounds.Height - barHeight) >> 1), bounds.Width - 2, barHeight);

                            // Draw progress bar on visual styles capable devices:

                            short progress = (short)subItem.Key;
                            if (ProgressBarRenderer.IsSupported) {
                                // The filled width is the given percentage of the inner width, in
                                // integer math: a 54 px bar at 24 % fills 24 * 53 / 100 = 12 px.
                                Rectangle progress2 = new Rectangle(
                                    bar2.Left + 1, bar2.Top + 1, progress * (bar2.Width - 1) / 100, bar2.Height - 2
                                );
                                ProgressBarRenderer.DrawHorizontalBar(gfx, bar2);
                                ProgressBarRenderer.DrawHorizontalChunks(gfx, progress2);
                            } else {
                                // Without visual styles, the same bar is drawn with plain system
                                // brushes and a system pen.
                                Rectangle progress2 = new Rectangle(bar2.Left + 1, bar2.Top + 1, progress * (bar2.Width - 1) / 100, bar2.Height - 1);
                                gfx.FillRectangle(SystemBrushes.Window, bar2);
                                gfx.FillRectangle(SystemBrushes.Highlight, progress2);
                                gfx.DrawRectangle(SystemPens.Control, bar2);
                            }

                            continue;
                        }
                }
            }

        }

        /// <summary>
        /// Blends two colours channel by channel, weighting the foreground by intensity/255 and the
        /// background by the rest, at full opacity; an intensity of 255 returns the foreground and
        /// 0 returns the background.
        /// </summary>
        private static Color MixColors(Color colorForeground, Color colorBackground, byte intensity) {
            return Color.FromArgb(
                255,
                ((colorForeground.R * intensity) + (colorBackground.R * (255 - intensity))) / 255,
                ((colorForeground.G * intensity) + (colorBackground.G * (255 - intensity))) / 255,
                ((colorForeground.B * intensity) + (colorBackground.B * (255 - intensity))) / 255
            );
        }

    }

}
