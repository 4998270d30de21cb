/*
 * Drives each interactive sample control the way a user would. A test builds the sample and shows
 * it through SampleHost, then works its list view with clicks and keys from UserInput and by
 * setting named controls of its options panel. It checks item state, raised events, item bounds
 * and pixels of painted bitmaps. The private helpers turn an item's bounds into click points, find
 * where dark pixels lie within a painted rectangle, and flatten items to their texts. Bounds are
 * read again after each action, because the asserts show them changing with layout and options.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ComponentOwl.BetterListView;
using ComponentOwl.BetterListView.Samples.CSharp;
using Xunit;

namespace ComponentOwl.Samples.Tests {
    /// <summary>
    /// The samples a user works with the mouse, the keyboard and their options panels, each shown in a form as the
    /// gallery shows it.
    /// </summary>
    public class InteractionSampleTests {
        // A click on the middle of the item's text.
        private static void ClickItem(BetterListView.BetterListView listView, BetterListViewItem item) {
            UserInput.Click(listView, UserInput.Middle(item.Bounds.SubItemBounds[0].BoundsText));
        }

        /// <summary>
        /// Clicks the centre of the item's check box area; the radio-button appearance is hit the
        /// same way.
        /// </summary>
        private static void ClickCheckBox(BetterListView.BetterListView listView, BetterListViewItem item) {
            UserInput.Click(listView, UserInput.Middle(item.Bounds.BoundsCheckBox));
        }

        /// <summary>
        /// Clicks the centre of the item's expand button area.
        /// </summary>
        private static void ClickExpandButton(BetterListView.BetterListView listView, BetterListViewItem item) {
            UserInput.Click(listView, UserInput.Middle(item.Bounds.BoundsExpandButton));
        }

        // Left and right end of the dark (text) pixels within a rectangle of the painted list.
        private static Tuple<int, int> InkSpan(Bitmap bitmap, Rectangle area) {
            // The bounds start inverted, so an area with no dark pixel returns (int.MaxValue,
            // int.MinValue). Callers test Item1 != int.MaxValue to mean that the area holds some
            // ink.
            int left = int.MaxValue, right = int.MinValue;
            // Reads every pixel of the area with GetPixel, so the area must lie inside the bitmap;
            // GetPixel throws for coordinates outside it.
            for (int y = area.Top; y < area.Bottom; y++) {
                for (int x = area.Left; x < area.Right; x++) {
                    // Brightness below 0.4 counts as ink. Black text (0) passes, while the 224
                    // grey of the background image (224/255, about 0.88) and window white (1.0) do
                    // not.
                    if (bitmap.GetPixel(x, y).GetBrightness() < 0.4f) {
                        left = Math.Min(left, x);
                        right = Math.Max(right, x);
                    }
                }
            }
            return Tuple.Create(left, right);
        }

        private static string[] Texts(IEnumerable<BetterListViewItem> items) {
            return items.Select(item => item.Text).ToArray();
        }

        [Fact]
        public void BackgroundImageFollowsTheAlignmentLayoutAndOpacityOptions() {
            var sample = new BackgroundImageSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample, 600, 500)) {
                Control options = sample.OptionsControl;
                // The image (256 px, grey) starts in the bottom right corner, faint.
                Assert.Equal(ContentAlignment.BottomRight, listView.BackgroundImageAlignment);
                Assert.Equal(64, listView.BackgroundImageOpacity);
                // The 256 px image covers this point only once it sits at the top left. At the
                // bottom right it leaves the point in window colour.
                Point empty = new Point(250, 250);
                using (Bitmap bitmap = SampleHost.Paint(listView)) {
                    Assert.Equal(SystemColors.Window.ToArgb(), bitmap.GetPixel(empty.X, empty.Y).ToArgb());
                    // At opacity 64 of 255, the grey blends mostly with the white: 255 - (255 -
                    // 224) * 64 / 255 is about 247. The red channel must therefore fall between
                    // the image grey and pure white.
                    Color faint = bitmap.GetPixel(listView.Width - 20, listView.Height - 20);
                    Assert.InRange(faint.R, 225, 254);
                }

                UserInput.Click(SampleHost.Named<RadioButton>(options, "radioButtonAlignmentTopLeft"), new Point(5, 5));
                // The asserts that follow check that both the radio click and the new track bar
                // value reached the list view.
                SampleHost.Named<TrackBar>(options, "trackBarOpacity").Value = 255;
                Assert.Equal(ContentAlignment.TopLeft, listView.BackgroundImageAlignment);
                Assert.Equal(255, listView.BackgroundImageOpacity);
                using (Bitmap bitmap = SampleHost.Paint(listView)) {
                    // At full opacity the pixel is the image's own grey, 224, 224, 224, with
                    // nothing blended in.
                    Assert.Equal(Color.FromArgb(224, 224, 224).ToArgb(), bitmap.GetPixel(empty.X, empty.Y).ToArgb());
                    Assert.Equal(SystemColors.Window.ToArgb(), bitmap.GetPixel(listView.Width - 20, listView.Height - 20).ToArgb());
                }

                // The cast relies on the combo box items being in ImageLayout order. Stretched,
                // the image fills the client area, so the bottom-right corner turns grey again.
                SampleHost.Named<ComboBox>(options, "comboBoxLayout").SelectedIndex = (int) ImageLayout.Stretch;
                Assert.Equal(ImageLayout.Stretch, listView.BackgroundImageLayout);
                using (Bitmap bitmap = SampleHost.Paint(listView))
                    Assert.Equal(Color.FromArgb(224, 224, 224).ToArgb(), bitmap.GetPixel(listView.Width - 20, listView.Height - 20).ToArgb());
            }
        }

        [Fact]
        public void ThreeStateCheckBoxesCycleAsTheOptionsSay() {
            var sample = new CheckBoxesSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            // The form is small, so the List view needs columns beyond the right edge; the
            // PageDown checks below depend on that.
            using (SampleHost.Show(sample, 200, 120)) {
                Control options = sample.OptionsControl;
                BetterListViewItem fred = listView.Items[0], radio = listView.Items[5];
                Assert.Equal(BetterListViewView.List, listView.View);
                // List view: the items flow down, then on in the next column.
                Assert.True(radio.Bounds.BoundsOuter.Left > fred.Bounds.BoundsOuter.Right);
                Assert.Equal(BetterListViewCheckBoxes.ThreeState, listView.CheckBoxes);
                // Item 3 shows no check box at first; once checkBoxHide is cleared further down,
                // it has one.
                Assert.True(listView.Items[3].Bounds.BoundsCheckBox.IsEmpty);

                var changes = new List<string>();
                // The two handlers write into one list. A click adds the per-item entry "text:new
                // state" first, then the collection entry "old states->new state", as the expected
                // list below interleaves them.
                listView.ItemChecked += (sender, e) => changes.Add(e.Item.Text + ":" + e.NewCheckState);
                listView.CheckedItemsChanged += (sender, e) => {
                    var oldStates = new List<CheckState>();
                    foreach (CheckState state in e.OldCheckStates)
                        oldStates.Add(state);
                    changes.Add(string.Join(",", oldStates) + "->" + e.NewCheckState);
                };

                // A click on the box: unchecked, checked, indeterminate, unchecked; a click on the text changes nothing.
                for (int i = 0; i < 3; i++)
                    ClickCheckBox(listView, fred);
                ClickItem(listView, fred);
                Assert.Equal(CheckState.Unchecked, fred.CheckState);
                Assert.Equal(new[] {
                    "fix Fred's tablet PC:Checked", "Unchecked->Checked",
                    "fix Fred's tablet PC:Indeterminate", "Checked->Indeterminate",
                    "fix Fred's tablet PC:Unchecked", "Indeterminate->Unchecked" }, changes);
                // The text click selected the first item without changing its check state.
                Assert.True(fred.Selected);

                // The radio button appearance only checks.
                ClickCheckBox(listView, radio);
                ClickCheckBox(listView, radio);
                Assert.Equal(CheckState.Checked, radio.CheckState);

                // Keys in List view: Right and Left go to the next and previous column; with columns past the
                // view, PageDown goes to the last item wholly in view, the next PageDown a view's width on.
                ClickItem(listView, fred);
                // The first item whose left edge lies right of the first item's right edge is the
                // top of the next column.
                BetterListViewItem nextColumn = listView.Items.First(item => item.Bounds.BoundsOuter.Left > fred.Bounds.BoundsOuter.Right);
                UserInput.Key(listView, Keys.Right);
                Assert.Same(nextColumn, listView.FocusedItem);
                UserInput.Key(listView, Keys.Left);
                Assert.Same(fred, listView.FocusedItem);
                // This is the precondition for the PageDown steps: the column holding item 5 runs
                // past the client width.
                Assert.True(radio.Bounds.BoundsOuter.Right > listView.ClientSize.Width);
                UserInput.Key(listView, Keys.PageDown);
                BetterListViewItem pageEnd = listView.FocusedItem;
                // The first PageDown stops at the last item whose right edge is within the client
                // width, and the item after it must already cross that edge.
                Assert.True(pageEnd.Bounds.BoundsOuter.Right <= listView.ClientSize.Width && listView.Items[pageEnd.Index + 1].Bounds.BoundsOuter.Right > listView.ClientSize.Width);
                UserInput.Key(listView, Keys.PageDown);
                Assert.True(listView.FocusedItem.Index > pageEnd.Index);

                // Two-state check boxes, shown on every item, in Details view, which opens at the top (not
                // scrolled down as far as List view was scrolled right); Space toggles the focused item.
                SampleHost.Named<CheckBox>(options, "checkBoxThreeState").Checked = false;
                SampleHost.Named<CheckBox>(options, "checkBoxHide").Checked = false;
                // The cast relies on the combo box items being in BetterListViewView order.
                SampleHost.Named<ComboBox>(options, "comboBoxView").SelectedIndex = (int) BetterListViewView.Details;
                Assert.Equal(BetterListViewCheckBoxes.TwoState, listView.CheckBoxes);
                Assert.Equal(BetterListViewView.Details, listView.View);
                // A top between 0 and one row height means the first item sits in the first row,
                // so Details does not open scrolled down.
                Assert.InRange(fred.Bounds.BoundsOuter.Top, 0, fred.Bounds.BoundsOuter.Height);
                ClickItem(listView, fred);
                BetterListViewItem rss = listView.Items[3], watchmen = listView.Items[2];
                Assert.False(rss.Bounds.BoundsCheckBox.IsEmpty);
                ClickCheckBox(listView, rss);
                ClickCheckBox(listView, watchmen);
                Assert.Equal(CheckState.Checked, rss.CheckState);
                Assert.Equal(CheckState.Checked, watchmen.CheckState);
                ClickCheckBox(listView, watchmen);
                Assert.Equal(CheckState.Unchecked, watchmen.CheckState);
                // The first item has the focus from the click just above and is unchecked after
                // its three-click cycle, so Space checks it.
                UserInput.Key(listView, Keys.Space);
                Assert.Equal(CheckState.Checked, fred.CheckState);
            }
        }

        [Fact]
        public void CircularSelectionWrapsTheArrowKeysAndSkipsTheNote() {
            var sample = new CircularSelectionSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample, 500, 400)) {
                BetterListViewItem note = listView.Items[0];
                // The second group's fourth item is the bottom of the list. The first group's
                // first item is the top selectable item, since the note above it cannot be
                // selected.
                BetterListViewItem first = listView.Groups[0].Items[0], last = listView.Groups[1].Items[3];
                var selections = new List<string>();
                var focus = new List<string>();
                listView.SelectedItemsChanged += (sender, e) => selections.Add(e.SelectionChangeMode + ":" + string.Join(",", Texts(e.SelectedItemsNew)));
                // The first focus change has no old item, which gives an entry starting with "->".
                listView.FocusedItemChanged += (sender, e) => focus.Add((e.FocusedItemOld == null ? "" : e.FocusedItemOld.Text) + "->" + e.FocusedItemNew.Text);

                // The note cannot be selected; the default group shows no header.
                ClickItem(listView, note);
                Assert.Empty(listView.SelectedItems);
                // A point 2 px below the note's top hits the note itself, so no default group
                // header occupies that spot.
                Assert.Equal(note, listView.GetItemAt(new Point(10, listView.Items[0].Bounds.BoundsOuter.Top + 2)));

                ClickItem(listView, last);
                // Down from the bottom item wraps to the top item; the Up that follows wraps back.
                UserInput.Key(listView, Keys.Down);
                Assert.Equal(new[] { first }, listView.SelectedItems);
                UserInput.Key(listView, Keys.Up);
                Assert.Equal(new[] { last }, listView.SelectedItems);
                UserInput.Key(listView, Keys.Up);
                Assert.Equal(new[] { listView.Groups[1].Items[2] }, listView.SelectedItems);
                // The first selection came from the mouse and the rest from keys; the mode names
                // are those the event reports.
                Assert.Equal(new[] {
                    "MouseUp:fourth item of the second group", "KeyBoard:first item of the first group",
                    "KeyBoard:fourth item of the second group", "KeyBoard:third item of the second group" }, selections);
                Assert.Equal(new[] {
                    "->fourth item of the second group", "fourth item of the second group->first item of the first group",
                    "first item of the first group->fourth item of the second group", "fourth item of the second group->third item of the second group" }, focus);

                // Without circular selection the last item stays.
                listView.CircularSelection = false;
                // Two Downs from the bottom item: without wrapping there is nowhere further to go.
                UserInput.Key(listView, Keys.Down);
                UserInput.Key(listView, Keys.Down);
                Assert.Equal(new[] { last }, listView.SelectedItems);
            }
        }

        [Fact]
        public void ContentAlignmentPaintsTextWhereItIsAligned() {
            var sample = new ContentAlignmentSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample, 560, 400)) {
                // The second group holds the text-alignment items, in the order top left, middle
                // centre, bottom right.
                BetterListViewGroup textGroup = listView.Groups[1];
                BetterListViewItem topLeft = textGroup.Items[0], middleCenter = textGroup.Items[1], bottomRight = textGroup.Items[2];
                using (Bitmap bitmap = SampleHost.Paint(listView)) {
                    foreach (BetterListViewItem item in new[] { topLeft, middleCenter, bottomRight }) {
                        Rectangle text = item.Bounds.SubItemBounds[0].BoundsTextArea;
                        Tuple<int, int> ink = InkSpan(bitmap, text);
                        // before and after are the blank columns between the text area's edges and
                        // the ink. For example, an area from 0 to 200 with ink from 3 to 80 gives
                        // before 3 and after 199 - 80 = 119.
                        int before = ink.Item1 - text.Left, after = text.Right - 1 - ink.Item2;
                        if (item == topLeft) Assert.InRange(before, 0, 5);
                        if (item == bottomRight) Assert.InRange(after, 0, 5);
                        // Centred text leaves nearly equal margins, so the difference stays within
                        // 4 px.
                        if (item == middleCenter) Assert.InRange(before - after, -4, 4);
                        // The margins must add up to more than 20 px, so the text is narrower than
                        // its area and its alignment can be measured at all.
                        Assert.True(before + after > 20, item.Text);
                    }
                    // The group header text is centred, the sub-item image sits at the right end of its column.
                    Rectangle header = listView.GetBounds(textGroup).BoundsText;
                    // The header text's centre must lie within 30 px of the list view's centre.
                    Assert.InRange(header.Left + header.Width / 2 - listView.Width / 2, -30, 30);
                    BetterListViewItem centered = listView.Groups[0].Items[0];
                    // The column width minus the image's right end, measured from the sub-item's
                    // left, is 0 to 6 px. That means the image ends at the right end of column 1.
                    Assert.InRange(listView.Columns[1].Width - (centered.Bounds.SubItemBounds[1].BoundsImage.Right - centered.Bounds.SubItemBounds[1].BoundsOuter.Left), 0, 6);
                }

                // What is painted is what a click hits.
                ClickItem(listView, middleCenter);
                Assert.Equal(new[] { middleCenter }, listView.SelectedItems);
                Assert.Equal(bottomRight, listView.GetItemAt(UserInput.Middle(bottomRight.Bounds.BoundsOuter)));
            }
        }

        [Fact]
        public void CustomItemHeightGivesEachRowItsHeight() {
            var sample = new CustomHeightSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample, 400, 700)) {
                // The sample opens with 11 items selected.
                Assert.Equal(11, listView.SelectedItems.Count);
                // The loop starts at 1, so the first item, which is the default-height one, is not
                // compared with CustomHeight.
                for (int i = 1; i < listView.Items.Count; i++) {
                    Assert.Equal(listView.Items[i].CustomHeight, listView.Items[i].Bounds.BoundsOuter.Height);
                    // A point 2 px above an item's bottom must hit that item and not the next one,
                    // so hit testing follows each custom height.
                    Assert.Equal(listView.Items[i], listView.GetItemAt(new Point(200, listView.Items[i].Bounds.BoundsOuter.Bottom - 2)));
                }

                ClickItem(listView, listView.Items[5]);
                // The expected texts keep the double space between the number and the word.
                Assert.Equal(new[] { "40  pixels" }, Texts(listView.SelectedItems));
                UserInput.Key(listView, Keys.Down);
                // Down then End must end on the last item, whatever Down selected.
                UserInput.Key(listView, Keys.End);
                Assert.Equal(new[] { "65  pixels" }, Texts(listView.SelectedItems));
                UserInput.Key(listView, Keys.Home);
                Assert.Equal(new[] { "default height" }, Texts(listView.SelectedItems));
            }
        }

        [Fact]
        public void EmptyTextIsPaintedInItsColourWhileTheListIsEmpty() {
            var sample = new EmptyTextSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample)) {
                // Clicking the middle and pressing Down in an empty list must select nothing.
                UserInput.Click(listView, new Point(listView.Width / 2, listView.Height / 2));
                UserInput.Key(listView, Keys.Down);
                Assert.Empty(listView.SelectedItems);
                // Counts pixels that are exactly RoyalBlue; smoothed edge pixels of other shades
                // are not counted, hence the threshold of 100.
                Func<Bitmap, int> royalBlue = bitmap => Enumerable.Range(0, bitmap.Width).Sum(x => Enumerable.Range(0, bitmap.Height)
                    .Count(y => bitmap.GetPixel(x, y).ToArgb() == Color.RoyalBlue.ToArgb()));
                using (Bitmap bitmap = SampleHost.Paint(listView)) {
                    Assert.True(royalBlue(bitmap) > 100);
                    // The corner away from the text keeps the white background.
                    Assert.Equal(Color.White.ToArgb(), bitmap.GetPixel(5, 5).ToArgb());
                }
                // Once the list holds any item, the empty text is gone and no pixel is RoyalBlue.
                listView.Items.Add("an item");
                using (Bitmap bitmap = SampleHost.Paint(listView))
                    Assert.Equal(0, royalBlue(bitmap));
            }
        }

        [Fact]
        public void FileExplorerBrowsesATreeOfFolders() {
            // A temporary folder with a unique name, built from the first 8 hex digits of a new
            // GUID, so that parallel or repeated runs do not collide.
            string root = Path.Combine(Path.GetTempPath(), "blv-explorer-" + Guid.NewGuid().ToString("N").Substring(0, 8));
            // The tree to browse: alpha with a child folder inner, beta, and a file a_b.txt whose
            // content is 4 characters.
            Directory.CreateDirectory(Path.Combine(root, "alpha", "inner"));
            Directory.CreateDirectory(Path.Combine(root, "beta"));
            File.WriteAllText(Path.Combine(root, "a_b.txt"), "1234");
            try {
                var sample = new FileExplorerSampleControl();
                var files = (BetterListView.BetterListView) sample.Component;
                using (Form form = SampleHost.Show(sample, 760, 520)) {
                    // The sample's content holds two list views; the one that is not the file list
                    // is the folder tree.
                    BetterListView.BetterListView folders = GalleryTests.Find<BetterListView.BetterListView>(sample.ContentControl).Single(listView => listView != files);
                    // Brings the form to the front before keys are sent.
                    form.Activate();

                    // The user walks the folder tree from the root with the keyboard: Right expands, Down moves on.
                    string[] steps = root.Split(new[] { Path.DirectorySeparatorChar }, StringSplitOptions.RemoveEmptyEntries);
                    // The temporary path is split on the separator with empty parts dropped, so
                    // the root itself is no step. For example, a path /tmp/x gives the steps "tmp"
                    // and "x", while the walk starts at the item named after the path root.
                    BetterListViewItem current = folders.Items.Single(item => item.Text == Path.GetPathRoot(root));
                    ClickItem(folders, current);
                    foreach (string step in steps) {
                        UserInput.Key(folders, Keys.Right);
                        Assert.True(current.IsExpanded, current.Text);
                        // Presses Down until the focused item has the step's name. The cap of 500
                        // ends the loop if the name never comes, and the assert below then fails
                        // with that step.
                        for (int i = 0; i < 500 && folders.FocusedItem.Text != step; i++)
                            UserInput.Key(folders, Keys.Down);
                        current = folders.FocusedItem;
                        Assert.Equal(step, current.Text);
                    }
                    Assert.Equal(new[] { current }, folders.SelectedItems);
                    // Folders first (in the order the file system gives them), then the files with their sizes.
                    Assert.Equal(new[] { "alpha", "beta" }, Texts(files.Items.Take(2)).OrderBy(text => text));
                    Assert.Equal("a_b.txt", files.Items[2].Text);
                    // The size sub-item's Key is the byte count as a long: "1234" written by
                    // File.WriteAllText as UTF-8 without a byte order mark is 4 bytes.
                    Assert.Equal(4L, files.Items[2].SubItems[2].Key);
                    // The underscore is drawn: its ink goes lower than that of a name without one.
                    using (Bitmap bitmap = SampleHost.Paint(files)) {
                        // Returns how far below the text's top the lowest row with ink lies. It
                        // scans from the text's top to 4 px below its bottom.
                        Func<BetterListViewItem, int> lowestInk = item => {
                            Rectangle text = item.Bounds.SubItemBounds[0].BoundsText;
                            // Last throws if no row in the range has ink.
                            return Enumerable.Range(text.Top, text.Height + 4).Last(y => InkSpan(bitmap, new Rectangle(text.Left, y, text.Width, 1)).Item1 != int.MaxValue) - text.Top;
                        };
                        Assert.True(lowestInk(files.Items[2]) > lowestInk(files.Items.Single(item => item.Text == "beta")));
                    }
                    // Expanding loads the next level: alpha has its child.
                    UserInput.Key(folders, Keys.Right);
                    // The focus is still on the temporary folder, so the Right just above expanded
                    // it in the tree, showing its two folders and alpha's child.
                    Assert.Equal(new[] { "alpha", "beta" }, Texts(current.ChildItems));
                    Assert.Equal(new[] { "inner" }, Texts(current.ChildItems[0].ChildItems));

                    // A double click on a folder in the file list opens it there and in the tree.
                    UserInput.DoubleClick(files, UserInput.Middle(files.Items.Single(item => item.Text == "alpha").Bounds.SubItemBounds[0].BoundsText));
                    // The file list now shows alpha's content, and the tree has moved its
                    // selection to alpha and expanded it.
                    Assert.Equal(new[] { "inner" }, Texts(files.Items));
                    Assert.Equal("alpha", folders.SelectedItems.Single().Text);
                    Assert.True(folders.SelectedItems[0].IsExpanded);

                    // The view buttons switch the file list between Details and List.
                    UserInput.Click(SampleHost.Named<RadioButton>(sample.ContentControl, "radioButtonViewList"), new Point(5, 5));
                    // Each radio button, once clicked, sets the file list's View directly.
                    Assert.Equal(BetterListViewView.List, files.View);
                    UserInput.Click(SampleHost.Named<RadioButton>(sample.ContentControl, "radioButtonViewDetails"), new Point(5, 5));
                    Assert.Equal(BetterListViewView.Details, files.View);
                }
            }
            finally {
                // Runs even when an assert fails, so the temporary folders and file are removed
                // recursively.
                Directory.Delete(root, true);
            }
        }

        [Fact]
        public void GroupsCollapseSelectAndFollowTheOptions() {
            var sample = new GroupsSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample, 500, 500)) {
                Control options = sample.OptionsControl;
                // The three groups in order, plus the item at index 6, which belongs to none of
                // them.
                BetterListViewGroup pictures = listView.Groups[0], soldOut = listView.Groups[1], other = listView.Groups[2];
                BetterListViewItem ungrouped = listView.Items[6];
                Assert.Equal(BetterListViewView.Details, listView.View);
                // GetBounds gives null for a group that is not laid out. The "other" group only
                // gets bounds once empty groups are shown below.
                Assert.Null(listView.GetBounds(other));
                // Kept to show that the ungrouped item moves up once the default group header is
                // hidden.
                int ungroupedTop = ungrouped.Bounds.BoundsOuter.Top;

                // A click on a header selects the group's items; its button collapses the group.
                UserInput.Click(listView, UserInput.Middle(listView.GetBounds(pictures).BoundsText));
                // The header click selected exactly the group's items, in the same order, and
                // focused the group.
                Assert.Equal(Texts(pictures.Items), Texts(listView.SelectedItems));
                Assert.Same(pictures, listView.FocusedGroup);
                UserInput.Click(listView, UserInput.Middle(listView.GetBounds(soldOut).BoundsExpandButton));
                Assert.False(soldOut.IsExpanded);
                // Items of a collapsed group have no bounds at all.
                Assert.Null(soldOut.Items[0].Bounds);
                // The focused header collapses and expands with the arrow keys.
                UserInput.Key(listView, Keys.Left);
                Assert.False(pictures.IsExpanded);
                UserInput.Key(listView, Keys.Right);
                Assert.True(pictures.IsExpanded);

                // The four options are changed before any check; each assert below tests one of
                // them.
                SampleHost.Named<CheckBox>(options, "checkBoxShowEmptyGroups").Checked = true;
                SampleHost.Named<CheckBox>(options, "checkBoxShowDefaultGroupHeader").Checked = false;
                SampleHost.Named<CheckBox>(options, "checkBoxShowExpandButtons").Checked = false;
                SampleHost.Named<CheckBox>(options, "checkBoxGroupHeaderBehaviorMouseSelectable").Checked = false;
                Assert.NotNull(listView.GetBounds(other));
                // Hiding the default group header lets the ungrouped item move up.
                Assert.True(ungrouped.Bounds.BoundsOuter.Top < ungroupedTop);
                Assert.True(listView.GetBounds(pictures).BoundsExpandButton.IsEmpty);
                UserInput.Click(listView, UserInput.Middle(ungrouped.Bounds.SubItemBounds[0].BoundsText));
                // With header clicks no longer selecting, this click leaves the selection on the
                // ungrouped item.
                UserInput.Click(listView, UserInput.Middle(listView.GetBounds(pictures).BoundsText));
                Assert.Equal(new[] { ungrouped }, listView.SelectedItems);

                // Horizontal: List view; in a short list a group's items take more than one column.
                UserInput.Click(SampleHost.Named<RadioButton>(options, "radioButtonGroupLayoutHorizontal"), new Point(5, 5));
                // The height is cut to 100 so that a group's items need more than one column, and
                // is restored after the check.
                listView.Height = 100;
                Assert.Equal(BetterListViewView.List, listView.View);
                Assert.True(pictures.Items[2].Bounds.BoundsOuter.Left > pictures.Items[0].Bounds.BoundsOuter.Right);
                listView.Height = 500;

                // The custom layout takes the view from the combo box; the sample's thumbnail settings stay.
                UserInput.Click(SampleHost.Named<RadioButton>(options, "radioButtonGroupLayoutCustom"), new Point(5, 5));
                // The cast relies on the combo box items being in BetterListViewView order.
                SampleHost.Named<ComboBox>(options, "comboBoxView").SelectedIndex = (int) BetterListViewView.Thumbnails;
                Assert.Equal(BetterListViewView.Thumbnails, listView.View);
                // The border type is read from the current item layout and must stay None after
                // the view change.
                Assert.Equal(ImageBorderType.None, listView.LayoutItemsCurrent.ImageBorderType);
                Rectangle first = pictures.Items[0].Bounds.BoundsOuter, second = pictures.Items[1].Bounds.BoundsOuter;
                Assert.Equal(first.Top, second.Top);
                Assert.True(second.Left > first.Right);
                // The check box click turns ShowGroups off, after which a group has no bounds.
                UserInput.Click(SampleHost.Named<CheckBox>(options, "checkBoxShowGroups"), new Point(5, 5));
                Assert.False(listView.ShowGroups);
                Assert.Null(listView.GetBounds(pictures));
            }
        }

        [Fact]
        public void InvisibleItemsHideWhenClickedAndComeBack() {
            var sample = new InvisibleItemsSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample, 512, 600)) {
                BetterListViewItem visibleOne = listView.Groups[0].Items[1], drawnOne = listView.Groups[1].Items[2];
                // Where the first group's second item lies now; once it is hidden, the next item
                // of that group moves up into this spot.
                Point where = UserInput.Middle(visibleOne.Bounds.BoundsOuter);
                // ItemActivate fires on a single click in this sample, as the two clicks below
                // show.
                var activated = new List<BetterListViewItem>();
                listView.ItemActivate += (sender, e) => activated.Add(e.Item);

                // One click activates: the first group hides the item, the second stops drawing it.
                ClickItem(listView, visibleOne);
                // The asserts after these two clicks check that each click activated its item.
                ClickItem(listView, drawnOne);
                Assert.Equal(new[] { visibleOne, drawnOne }, activated);
                Assert.False(visibleOne.Visible);
                Assert.Null(visibleOne.Bounds);
                Assert.Equal(listView.Groups[0].Items[2], listView.GetItemAt(where));
                // The second group's handler leaves false in the item's Tag, and the button resets
                // it to null.
                Assert.Equal(false, drawnOne.Tag);
                using (Bitmap bitmap = SampleHost.Paint(listView)) {
                    Rectangle image = drawnOne.Bounds.SubItemBounds[0].BoundsImage;
                    // The centre of the item's image shows the window colour, so the image is no
                    // longer drawn.
                    Assert.Equal(SystemColors.Window.ToArgb(), bitmap.GetPixel(image.Left + image.Width / 2, image.Top + image.Height / 2).ToArgb());
                }

                // A click on empty space activates nothing.
                UserInput.Click(listView, new Point(listView.Width - 40, listView.GetBounds(listView.Groups[1]).BoundsOuter.Top - 4));
                // The click on empty space raised no third activation.
                Assert.Equal(2, activated.Count);

                // The options panel has exactly one button; Single throws otherwise.
                UserInput.Click(GalleryTests.Find<Button>(sample.OptionsControl).Single(), new Point(5, 5));
                Assert.True(visibleOne.Visible);
                Assert.Null(drawnOne.Tag);
                Assert.Equal(visibleOne, listView.GetItemAt(where));
            }
        }

        [Fact]
        public void ItemFormattingShowsFormattedTextsThatFollowExpansionAndTheOption() {
            var sample = new ItemFormatSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample, 512, 300)) {
                BetterListViewItem racquet = listView.Items[1];
                // DisplayText differs from Text: while the bundle is collapsed, a hint is
                // appended.
                Assert.Equal("Acme Tennis Racquet (double-click to expand)", racquet.SubItems[0].DisplayText);
                // The count sub-item shows a formatted text with a unit suffix.
                Assert.Equal("7 pcs", racquet.SubItems[1].DisplayText);
                Assert.Equal("Acme Tennis Racquet", racquet.Text);

                // A double click on the bundle expands it (the sample's handler) and drops the hint.
                UserInput.DoubleClick(listView, UserInput.Middle(racquet.Bounds.SubItemBounds[0].BoundsText));
                // The double click expanded the bundle and dropped the hint from its display text.
                Assert.True(racquet.IsExpanded);
                Assert.Equal("Acme Tennis Racquet", racquet.SubItems[0].DisplayText);
                Assert.Equal("6 pcs", racquet.ChildItems[1].SubItems[1].DisplayText);
                // The parts cannot be selected; the expand button collapses again.
                ClickItem(listView, racquet.ChildItems[0]);
                // A click on a part keeps the bundle as the only selected item.
                Assert.Equal(new[] { racquet }, listView.SelectedItems);
                // The first bundle is expanded at this point, so a click on its button collapses
                // it and brings its hint back.
                ClickExpandButton(listView, listView.Items[0]);
                Assert.False(listView.Items[0].IsExpanded);
                Assert.Equal("Acme Ultrabook ABC-123 (double-click to expand)", listView.Items[0].SubItems[0].DisplayText);

                // The options panel's only check box turns the formatting off, so the plain text
                // and the raw count are shown.
                UserInput.Click(GalleryTests.Find<CheckBox>(sample.OptionsControl).Single(), new Point(5, 5));
                Assert.Equal("Acme Ultrabook ABC-123", listView.Items[0].SubItems[0].DisplayText);
                Assert.Equal("0", listView.Items[0].SubItems[1].DisplayText);
            }
        }

        [Fact]
        public void ItemHierarchyExpandsByButtonAndKeyboardAndFollowsTheIndentOptions() {
            var sample = new ItemHierarchySampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample, 500, 400)) {
                Control options = sample.OptionsControl;
                BetterListViewItem documents = listView.Items[0], bob = documents.ChildItems[1], notes = listView.Items[1];
                var events = new List<string>();
                listView.ItemExpand += (sender, e) => events.Add("expand " + e.Item.Text);
                listView.ItemCollapse += (sender, e) => events.Add("collapse " + e.Item.Text);
                // The item with index 1 among the documents' children starts collapsed, so its
                // children have no bounds.
                Assert.Null(bob.ChildItems[0].Bounds);

                // The asserts after this click check that the button expanded the item without
                // selecting anything.
                ClickExpandButton(listView, bob);
                Assert.NotNull(bob.ChildItems[0].Bounds);
                // An expand-button click does not select the item.
                Assert.Empty(listView.SelectedItems);
                // Left collapses, else goes to the parent; Right expands, else goes to the first child.
                ClickItem(listView, notes);
                // Traced: Left collapses Notes, Up moves to the last child of the expanded
                // documents child, Left goes to its parent, Left collapses that parent, and Left
                // goes on to the documents item.
                UserInput.Key(listView, Keys.Left);
                UserInput.Key(listView, Keys.Up);
                Assert.Equal(new[] { bob.ChildItems[2] }, listView.SelectedItems);
                UserInput.Key(listView, Keys.Left);
                UserInput.Key(listView, Keys.Left);
                UserInput.Key(listView, Keys.Left);
                Assert.Equal(new[] { "expand Bob's Documents", "collapse Notes", "collapse Bob's Documents" }, events);
                Assert.Equal(new[] { documents }, listView.SelectedItems);
                // The documents item is already expanded, so Right moves to its first child
                // instead of expanding.
                UserInput.Key(listView, Keys.Right);
                Assert.Equal(new[] { documents.ChildItems[0] }, listView.SelectedItems);
                // The four Downs pass the rows shown between the first child and the next child of
                // the documents item.
                UserInput.Key(listView, Keys.Down);
                UserInput.Key(listView, Keys.Down);
                UserInput.Key(listView, Keys.Down);
                UserInput.Key(listView, Keys.Down);
                Assert.Equal(new[] { bob }, listView.SelectedItems);
                // That child was collapsed by the Left steps, so Right expands it again and adds
                // the fourth event.
                UserInput.Key(listView, Keys.Right);
                Assert.Equal(new[] { "expand Bob's Documents", "collapse Notes", "collapse Bob's Documents", "expand Bob's Documents" }, events);

                // Without expand buttons and with a custom indent, each level is indented by the track bar's value.
                SampleHost.Named<CheckBox>(options, "checkBoxExpandButtons").Checked = false;
                // The custom indent only applies with its check box on; the track bar then sets 40
                // px per level.
                SampleHost.Named<CheckBox>(options, "checkBoxCustomIndent").Checked = true;
                SampleHost.Named<TrackBar>(options, "trackBarIndent").Value = 40;
                Assert.False(listView.ShowItemExpandButtons);
                Assert.Equal(40, listView.Indent);
                Assert.True(documents.Bounds.BoundsExpandButton.IsEmpty);
                // Each level adds one indent: a child starts 40 px and a grandchild 80 px right of
                // the top item's inner bounds.
                Assert.Equal(40, documents.ChildItems[0].Bounds.SubItemBounds[0].BoundsInner.Left - documents.Bounds.SubItemBounds[0].BoundsInner.Left);
                Assert.Equal(80, documents.ChildItems[0].ChildItems[0].Bounds.SubItemBounds[0].BoundsInner.Left - documents.Bounds.SubItemBounds[0].BoundsInner.Left);
            }
        }

        [Fact]
        public void PerformanceListMovesByPagesThroughTenThousandItems() {
            var sample = new PerformanceSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample, 400, 296)) {
                Assert.Equal(10000, listView.Items.Count);
                ClickItem(listView, listView.Items[0]);
                // The stopwatch covers the whole key sequence over 10000 items, which must finish
                // within 5 seconds.
                var watch = System.Diagnostics.Stopwatch.StartNew();
                // PageDown: the last item wholly in view, then one page further.
                int rows = (listView.ClientSize.Height - listView.Items[0].Bounds.BoundsOuter.Top) / listView.Items[0].Bounds.BoundsSpacing.Height;
                // rows, computed above, is how many row spacings fit below the first item's top.
                // For example, a client height of 270, a top of 24 and a spacing of 20 give 246 /
                // 20 = 12 rows.
                UserInput.Key(listView, Keys.PageDown);
                int paged = listView.SelectedItems.Single().Index;
                // The tolerance down to rows - 2 allows for the zero-based index and a partly
                // visible last row.
                Assert.InRange(paged, rows - 2, rows);
                Assert.True(listView.Items[paged].Bounds.BoundsOuter.Bottom <= listView.ClientSize.Height);
                UserInput.Key(listView, Keys.PageDown);
                // The second PageDown moves on by about one page of rows from the first one.
                Assert.InRange(listView.SelectedItems.Single().Index - paged, rows - 2, rows);
                Assert.Equal(listView.SelectedItems[0], listView.FocusedItem);
                UserInput.Key(listView, Keys.End);
                Assert.Equal("Item 10000", listView.SelectedItems.Single().Text);
                Rectangle last = listView.Items[9999].Bounds.BoundsOuter;
                // After End, the last item lies wholly in view, and the view has scrolled so the
                // item is not at the very top.
                Assert.True(last.Bottom <= listView.ClientSize.Height && last.Top > 0);
                UserInput.Key(listView, Keys.Up);
                Assert.Equal("Item 9999", listView.SelectedItems.Single().Text);
                Assert.True(watch.ElapsedMilliseconds < 5000);

                // The content's only button adds the 10000 items again; afterwards the count stays
                // 10000, nothing is selected, and the label reports the time taken.
                UserInput.Click(GalleryTests.Find<Button>(sample.ContentControl).Single(), new Point(5, 5));
                Assert.Equal(10000, listView.Items.Count);
                Assert.Empty(listView.SelectedItems);
                Assert.StartsWith("10000 items added in", GalleryTests.Find<Label>(sample.ContentControl).Single().Text);
            }
        }

        [Fact]
        public void RadioButtonsAnswerEachQuestionOnce() {
            var sample = new RadioButtonsSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample)) {
                BetterListViewItem children = listView.Items[0], pets = listView.Items[2];
                // Traced: the first question's second answer, then its third answer twice, which
                // leaves only the third checked; then the second question's first answer.
                ClickCheckBox(listView, children.ChildItems[1]);
                ClickCheckBox(listView, children.ChildItems[2]);
                ClickCheckBox(listView, children.ChildItems[2]);
                ClickCheckBox(listView, pets.ChildItems[0]);
                Assert.Equal(new[] { false, false, true }, children.ChildItems.Select(item => item.Checked));
                Assert.Equal(new[] { true, false }, pets.ChildItems.Select(item => item.Checked));
                // The questions are plain check boxes; nothing can be selected.
                ClickCheckBox(listView, pets);
                // The first question clicked twice goes back to unchecked, while the second
                // question checked once stays checked, as plain check boxes do.
                ClickCheckBox(listView, children);
                ClickCheckBox(listView, children);
                Assert.True(pets.Checked);
                Assert.False(children.Checked);
                // A click on an answer followed by Down must leave nothing selected.
                ClickItem(listView, pets.ChildItems[1]);
                UserInput.Key(listView, Keys.Down);
                Assert.Empty(listView.SelectedItems);
            }
        }

        [Fact]
        public void SubItemCheckBoxesToggleWhenEnabled() {
            var sample = new SubItemCheckBoxesSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample, 528, 128)) {
                BetterListViewItem boxes = listView.Items[0], radios = listView.Items[1];
                // Clicks the centre of one sub-item's check box, with the index counting sub-items
                // from 0.
                Action<BetterListViewItem, int> click = (item, index) => UserInput.Click(listView, UserInput.Middle(item.Bounds.SubItemBounds[index].BoundsCheckBox));
                click(boxes, 1);
                click(boxes, 2);
                click(radios, 1);
                click(radios, 2);
                click(radios, 2);
                click(radios, 3);
                // Check boxes in the first row toggle independently; the expected states of the
                // second row follow from the clicks above.
                Assert.Equal(new[] { true, true }, new[] { boxes.SubItems[1].Checked, boxes.SubItems[2].Checked });
                Assert.Equal(new[] { true, true, false }, new[] { radios.SubItems[1].Checked, radios.SubItems[2].Checked, radios.SubItems[3].Checked });
                click(boxes, 1);
                Assert.False(boxes.SubItems[1].Checked);
                // Sub-item 3 of the first row is still hit as a sub-item but has no check box.
                Assert.Equal(boxes.SubItems[3], listView.GetSubItemAt(UserInput.Middle(boxes.Bounds.SubItemBounds[3].BoundsText)));
                Assert.True(boxes.Bounds.SubItemBounds[3].BoundsCheckBox.IsEmpty);
                // Checks on sub-items do not make any item count as checked.
                Assert.Empty(listView.CheckedItems);
            }
        }

        [Fact]
        public void TextFormattingShowsMoreLinesWithTheOptions() {
            var sample = new TextSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample, 640, 512)) {
                Control options = sample.OptionsControl;
                BetterListViewItem trimmed = listView.Groups[0].Items[0], none = listView.Groups[1].Items[0], layout = listView.Groups[1].Items[1];
                // The one-line height and the first item's top are taken before the options
                // change.
                int oneLine = trimmed.Bounds.BoundsOuter.Height;
                int itemsTop = listView.Items[0].Bounds.BoundsOuter.Top;
                Assert.Equal(BetterListViewTextWrapping.None, none.SubItems[1].TextWrapping);
                Assert.Equal(BetterListViewTextWrapping.Layout, layout.SubItems[1].TextWrapping);

                // Multi-line items are set to 2 lines and column headers to 1, as the next two
                // asserts read back.
                SampleHost.Named<CheckBox>(options, "checkBoxMultiLineItems").Checked = true;
                SampleHost.Named<CheckBox>(options, "checkBoxMultiLineColumns").Checked = false;
                Assert.Equal(2, listView.LayoutItemsCurrent.MaximumTextLines);
                Assert.Equal(1, listView.LayoutColumns.MaximumTextLines);
                // Two lines take at most twice the one-line height and at least 8 px less. For
                // example, a one-line height of 20 allows 32 to 40.
                Assert.InRange(trimmed.Bounds.BoundsOuter.Height, 2 * oneLine - 8, 2 * oneLine);
                // With the column headers limited to one line, the first item starts higher than
                // before.
                Assert.True(listView.Items[0].Bounds.BoundsOuter.Top < itemsTop);

                // Both wrapping rows show two lines or more: without wrapping the text's own lines, with wrapping the first one wrapped.
                using (Bitmap bitmap = SampleHost.Paint(listView)) {
                    Func<BetterListViewItem, int, bool> inked = (item, line) => {
                        Rectangle text = item.Bounds.SubItemBounds[1].BoundsText;
                        int half = text.Height / 2;
                        return InkSpan(bitmap, new Rectangle(text.Left, text.Top + line * half, text.Width, half)).Item1 != int.MaxValue;
                    };
                    Assert.True(inked(none, 0) && inked(none, 1));
                    Assert.True(inked(layout, 0) && inked(layout, 1));
                }
                // Even with its text on several lines, the row is hit and selected by one click.
                ClickItem(listView, layout);
                Assert.Equal(new[] { layout }, listView.SelectedItems);
            }
        }

        [Fact]
        public void ThumbnailsFollowTheSizeAndBorderOptions() {
            var sample = new ThumbnailsSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (SampleHost.Show(sample, 640, 512)) {
                Control options = sample.OptionsControl;
                BetterListViewItem first = listView.Items[0];
                Assert.Equal(BetterListViewView.Thumbnails, listView.View);
                // The sample opens in the Thumbnails view with a 128 px image slot and uneven
                // padding of 8 on the top left and 9 on the bottom right.
                Assert.Equal(new Size(128, 128), listView.LayoutItemsCurrent.SubItemImageSizes[0].MaximumSize);
                Assert.Equal(new Padding(8, 8, 9, 9), listView.LayoutItemsCurrent.ImagePadding);
                // Measured again after the options change to see how far the text moved.
                Func<int> textOffset = () => first.Bounds.SubItemBounds[0].BoundsText.Top - first.Bounds.BoundsOuter.Top;
                int offset = textOffset();
                Assert.Equal(128, first.Bounds.SubItemBounds[0].BoundsImage.Width);

                // The options panel has one track bar and one combo box. Value 2 gives a 64 px
                // slot, as asserted below, and the combo index relies on ImageBorderType order.
                GalleryTests.Find<TrackBar>(options).Single().Value = 2;
                GalleryTests.Find<ComboBox>(options).Single().SelectedIndex = (int) ImageBorderType.None;
                Assert.Equal(new Size(64, 64), listView.LayoutItemsCurrent.SubItemImageSizes[0].MaximumSize);
                Assert.Equal(ImageBorderType.None, listView.LayoutItemsCurrent.ImageBorderType);
                Assert.Equal(new Padding(4), listView.LayoutItemsCurrent.ImagePadding);
                // The image slot shrinks to 64 px with 4 px around it: the text moves up by 64 + 9.
                Assert.Equal(new Size(64, 48), first.Bounds.SubItemBounds[0].BoundsImage.Size);
                // Slot plus padding was 8 + 128 + 9 = 145 px high and becomes 4 + 64 + 4 = 72 px,
                // so the text moves up by 73. The image's own 48 px height plays no part.
                Assert.Equal(offset - 73, textOffset());

                // The thumbnails flow in rows: Right goes to the next one, Down to the one below.
                ClickItem(listView, first);
                // Right moves to the next thumbnail in the same row.
                UserInput.Key(listView, Keys.Right);
                Assert.Equal(new[] { listView.Items[1] }, listView.SelectedItems);
                UserInput.Key(listView, Keys.Down);
                // Down must pick a thumbnail below that one, not the next in the list order.
                BetterListViewItem below = listView.SelectedItems.Single();
                Assert.True(below.Bounds.BoundsOuter.Top > listView.Items[1].Bounds.BoundsOuter.Bottom);
                // It lies in the same column within 4 px.
                Assert.InRange(below.Bounds.BoundsOuter.Left - listView.Items[1].Bounds.BoundsOuter.Left, -4, 4);
            }
        }
    }
}
