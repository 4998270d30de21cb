/*
 * These tests drive three drag-related list-view samples through simulated mouse input and check
 * the results: item order, the drag data, the reorder events and the painted pixels. Each test
 * builds a sample and casts its Component to the list view. It shows the sample in a form that the
 * using block disposes, and toggles option controls found by name in OptionsControl before acting.
 * Drags and drops are separate steps, so a test can inspect the source's DragDataObject between
 * them and choose which list receives it.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ComponentOwl.BetterListView;
using ComponentOwl.BetterListView.Samples.CSharp;
using Xunit;

namespace ComponentOwl.Samples.Tests {
    /// <summary>
    /// The samples whose list views the user drags on (items between lists and within one, the insertion mark),
    /// each shown in a form as the gallery shows it.
    /// </summary>
    public class DragSampleTests {
        /// <summary>
        /// Projects items to their Text so an order can be compared with a plain string array.
        /// </summary>
        private static string[] Texts(IEnumerable<BetterListViewItem> items) {
            return items.Select(item => item.Text).ToArray();
        }

        /// <summary>
        /// The point sits 10 px inside the left edge of the first sub-item's text bounds, halfway
        /// down; text bounds at (30, 50) sized 80x16 give (40, 58).
        /// </summary>
        private static Point TextMiddle(BetterListViewItem item) {
            Rectangle text = item.Bounds.SubItemBounds[0].BoundsText;
            return new Point(text.Left + 10, text.Top + text.Height / 2);
        }

        [Fact]
        public void ItemsDraggedToTheOtherListArriveAsTheChosenEffectSays() {
            var sample = new DragDropSampleControl();
            var custom = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample)) {
                var predefined = SampleHost.Named<BetterListView.BetterListView>(sample.ContentControl, "listViewPredefined");
                BetterListViewItem train = predefined.Items[0];

                // Train leaves the predefined list and is dropped on the lower half of Green: no modifier key,
                // so the sample moves it there (a copy of it, the original is removed).
                Point from = TextMiddle(train);
                // The drag ends 40 px beyond the predefined list's right edge, so nothing is
                // dropped in the source; the drop onto the custom list is a separate call that
                // reuses the source's data object and allowed effects.
                UserInput.Drag(predefined, from, new Point(predefined.Width + 40, from.Y));
                var dragData = (BetterListViewItemDragData) predefined.DragDataObject.GetData(typeof(BetterListViewItemDragData));
                Assert.Equal("listViewPredefined", dragData.DragSourceName);
                Assert.Equal(new[] { "Train" }, Texts(dragData.Items));
                Rectangle green = custom.Items[1].Bounds.BoundsOuter;
                // Green.Bottom - 3 lies in the lower part of Green's row, so Train is inserted
                // after Green, at index 2.
                DragDropEffects effect = UserInput.Drop(custom, new Point(green.Left + 20, green.Bottom - 3), predefined.DragDataObject, predefined.AllowedDragEffects);
                Assert.Equal(DragDropEffects.Move, effect);
                Assert.Equal(new[] { "Sailboat", "Helicopter", "Sports Car" }, Texts(predefined.Items));
                Assert.Equal(new[] { "Red", "Green", "Train", "Blue", "Black" }, Texts(custom.Items));
                // The item that arrives is a different instance from the one dragged.
                Assert.NotSame(train, custom.Items[2]);

                // Without Move among the custom list's allowed effects (its options panel), the move the sample
                // chooses is refused: nothing arrives, nothing leaves.
                UserInput.Click(SampleHost.Named<CheckBox>(sample.OptionsControl, "checkBoxEffectMove"), new Point(5, 5));
                // Clicking the Move box cleared Move from the custom list, leaving only Copy, so
                // the later drop is refused.
                Assert.Equal(DragDropEffects.Copy, custom.AllowedDragEffects);
                from = TextMiddle(custom.Items[0]);
                // The drag ends 40 px left of the custom list, outside it.
                UserInput.Drag(custom, from, new Point(-40, from.Y));
                Rectangle sailboat = predefined.Items[0].Bounds.BoundsOuter;
                // Sailboat.Top + 3 is in the upper part of its row, aiming before Sailboat.
                effect = UserInput.Drop(predefined, new Point(sailboat.Left + 20, sailboat.Top + 3), custom.DragDataObject, custom.AllowedDragEffects);
                Assert.Equal(DragDropEffects.None, effect);
                Assert.Equal(new[] { "Sailboat", "Helicopter", "Sports Car" }, Texts(predefined.Items));
                Assert.Equal(new[] { "Red", "Green", "Train", "Blue", "Black" }, Texts(custom.Items));
            }
        }

        [Fact]
        public void ReorderingKeepsItemGroupsWhenTheOptionSaysSo() {
            var sample = new ItemReorderSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample, 0, 500)) {
                var reorders = new List<string>();
                // Records each ItemReorder event as the dragged texts joined by commas, then "@"
                // and the target index, for example "Alpha item@5".
                listView.ItemReorder += (sender, e) => reorders.Add(string.Join(",", Texts(e.SourceItems)) + "@" + e.TargetAddress.Index);
                UserInput.Click(SampleHost.Named<CheckBox>(sample.OptionsControl, "checkBoxKeepGroups"), new Point(5, 5));
                Assert.Equal(BetterListViewItemReorderOptions.KeepItemGroups, listView.ItemReorderOptions);
                BetterListViewItem alpha = listView.Items[0], bravo = listView.Items[1], echo = listView.Items[4];
                BetterListViewGroup firstGroup = listView.Groups[0];
                // Checks that Bravo's row is fully visible in the 500 px tall host, so points
                // taken from its bounds land inside the client area.
                Assert.True(listView.ClientRectangle.Contains(bravo.Bounds.BoundsOuter));

                // Alpha (first group) dragged before Bravo (second group) stays where it is.
                Rectangle row = bravo.Bounds.BoundsOuter;
                // Top + 2 aims before Bravo, which crosses into the second group.
                UserInput.Drag(listView, TextMiddle(alpha), new Point(row.Left + 40, row.Top + 2));
                Assert.Equal(new[] { "Alpha item", "Bravo item", "Charlie item", "Delta item", "Echo item", "Foxtrot item" }, Texts(listView.Items));
                Assert.Same(firstGroup, alpha.Group);
                Assert.Empty(reorders);

                // Within its group, dragged below Echo, it moves there.
                row = echo.Bounds.BoundsOuter;
                // Bottom - 2 aims after Echo; the event reports 5, Echo's index + 1 while Alpha is
                // still first, although Alpha ends at index 4.
                UserInput.Drag(listView, TextMiddle(alpha), new Point(row.Left + 40, row.Bottom - 2));
                Assert.Equal(new[] { "Bravo item", "Charlie item", "Delta item", "Echo item", "Alpha item", "Foxtrot item" }, Texts(listView.Items));
                Assert.Same(firstGroup, alpha.Group);
                Assert.Equal(new[] { "Alpha item@5" }, reorders);
            }
        }

        [Fact]
        public void TheInsertionMarkIsDrawnWhereTheOptionsPlaceIt() {
            var sample = new InsertionMarkSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample)) {
                // The enum value is used as the combo index, so the combo's entries must follow
                // the enum's declaration order.
                SampleHost.Named<ComboBox>(sample.OptionsControl, "comboBoxInsertionMarkPlacement").SelectedIndex = (int) InsertionMarkPlacement.BeforeFirstChild;
                UserInput.Click(SampleHost.Named<CheckBox>(sample.OptionsControl, "checkBoxCustomColor"), new Point(5, 5));
                BetterListViewItem firstChild = listView.Items[1].ChildItems[0];
                Assert.Same(firstChild, listView.InsertionMark.Location.Address.Item);
                Assert.Equal(BetterListViewDropPart.BeforeItem, listView.InsertionMark.Location.DropPart);

                // A half-transparent blue line along the top of the first child's row, nowhere else.
                Rectangle row = firstChild.Bounds.BoundsOuter;
                using (Bitmap bitmap = SampleHost.Paint(listView)) {
                    // The thresholds accept a blue blended with a lighter background rather than
                    // one exact colour.
                    Func<int, int, bool> blue = (x, y) => { Color pixel = bitmap.GetPixel(x, y); return pixel.B > 200 && pixel.R < 160 && pixel.G < 160; };
                    // Every x from Left + 20 to Right - 21 on the line just below the row's top
                    // must be blue; the 20 px margins leave the line's ends unchecked.
                    Assert.True(Enumerable.Range(row.Left + 20, row.Width - 40).All(x => blue(x, row.Top + 1)));
                    Rectangle other = listView.Items[0].Bounds.BoundsOuter;
                    // This scans the column at Left + 200 from the first item's top to 2 px above
                    // the bottom, skipping y within 2 px of the mark; for a mark at y = 41, rows
                    // 39 to 43 are skipped, and no other pixel may be blue.
                    Assert.False(Enumerable.Range(other.Top, listView.Height - other.Top - 2).Where(y => Math.Abs(y - row.Top - 1) > 2).Any(y => blue(row.Left + 200, y)));
                }

                // Not enabled: drawn grey.
                UserInput.Click(SampleHost.Named<CheckBox>(sample.OptionsControl, "checkBoxEnabled"), new Point(5, 5));
                // Once disabled, the same pixel must match GrayText exactly, with no blending
                // tolerance.
                using (Bitmap bitmap = SampleHost.Paint(listView))
                    Assert.Equal(SystemColors.GrayText.ToArgb(), bitmap.GetPixel(row.Left + 200, row.Top + 1).ToArgb());
            }
        }
    }
}
