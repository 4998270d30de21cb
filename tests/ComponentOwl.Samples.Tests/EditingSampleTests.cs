using System;
using System.Drawing;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using ComponentOwl.BetterListView;
using ComponentOwl.BetterListView.Samples.CSharp;
using Xunit;

namespace ComponentOwl.Samples.Tests {
    /// <summary>
    /// The samples that sort and edit their lists (Sorting, Label Edit, Embedded Controls, Overview, Read-only Mode),
    /// each shown in a form as the gallery shows it and worked as a user works it.
    /// </summary>
    public class EditingSampleTests {
        private static Form ShowSample(SampleControl sample) {
            return SampleHost.Show(sample, Math.Max(sample.Width, 520), Math.Max(sample.Height, 360));
        }

        private static T Find<T>(Control parent, string text) where T : Control {
            return GalleryTests.Find<T>(parent).Single(control => control.Text == text);
        }

        private static void ClickHeader(BetterListView.BetterListView listView, int column) {
            UserInput.Click(listView, UserInput.Middle(listView.GetBounds(listView.Columns[column]).BoundsOuter));
        }

        private static void ClickCell(BetterListView.BetterListView listView, BetterListViewItem item, int column) {
            UserInput.Click(listView, UserInput.Middle(item.Bounds.SubItemBounds[column].BoundsText));
        }

        // The editor the list shows (none: null); the scroll bar is no editor.
        private static T Editor<T>(BetterListView.BetterListView listView) where T : Control {
            return listView.Controls.OfType<T>().SingleOrDefault(control => control.Visible && !(control is ScrollBar));
        }

        private static string[] Titles(BetterListView.BetterListView listView) {
            return listView.Items.Select(item => item.Text).ToArray();
        }

        [Fact]
        public void SortingOrdersByTheClickedColumnAsTheChosenComparerSays() {
            var sample = new SortSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (ShowSample(sample)) {
                Control options = sample.OptionsControl;

                // Default comparer: the titles as text, "2001…" before "21 Grams".
                ClickHeader(listView, 0);
                Assert.Equal(new[] { "2001: A Space Odyssey", "2012", "21 Grams", "40 Days and 40 Nights", "88 Minutes", "American Psycho" }, Titles(listView).Take(6));

                // Natural comparer: the numbers in the titles by value.
                UserInput.Click(Find<RadioButton>(options, "Natural (Alphanumeric)"), new Point(5, 5));
                Assert.Equal(new[] { "21 Grams", "40 Days and 40 Nights", "88 Minutes", "2001: A Space Odyssey", "2012", "American Psycho" }, Titles(listView).Take(6));

                // The sample's check box comparer: checking an item brings it to the top (the sample's ItemChecked handler sorts).
                UserInput.Click(Find<RadioButton>(options, "Custom (check box comparison)"), new Point(5, 5));
                BetterListViewItem munich = listView.Items.Single(item => item.Text == "Munich");
                UserInput.Click(listView, UserInput.Middle(munich.Bounds.BoundsCheckBox));
                Assert.Equal(new[] { "Munich", "2001: A Space Odyssey", "2012" }, Titles(listView).Take(3));

                // Duration: the checked item first, then by the minutes (the Key), not by the text ("98 min" after "188 min").
                ClickHeader(listView, 3);
                Assert.Equal(new[] { "Munich", "40 Days and 40 Nights", "American Psycho", "Barfly" }, Titles(listView).Take(4));
            }
        }

        [Fact]
        public void LabelEditKeepsAnAcceptedDateAndRefusesAnUnlistedPosition() {
            var sample = new LabelEditSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (ShowSample(sample)) {
                BetterListViewItem player = listView.Items[1];
                BetterListViewSubItem birthdate = player.SubItems[1], position = player.SubItems[2];

                // F2 (the options' default) edits the clicked cell in the sample's date picker.
                ClickCell(listView, player, 1);
                UserInput.Key(listView, Keys.F2);
                var picker = Editor<DateTimePicker>(listView);
                Assert.NotNull(picker);
                DateTime date = new DateTime(1979, 1, 2);
                picker.Value = date;
                UserInput.Key(picker, Keys.Enter);
                Assert.Null(Editor<DateTimePicker>(listView));
                Assert.Equal(date.ToShortDateString(), birthdate.Text);
                // The sample's AfterLabelEdit handler keeps the key the column sorts by.
                Assert.Equal(date, birthdate.Key);

                // Right moves the edit to the position, whose combo box takes only the sample's positions.
                UserInput.Key(listView, Keys.F2);
                UserInput.Key(Editor<DateTimePicker>(listView), Keys.Right);
                var combo = Editor<ComboBox>(listView);
                Assert.Equal("Defenceman", combo.Text);
                combo.Text = "Striker";
                UserInput.Key(combo, Keys.Enter);
                Assert.Equal("Defenceman", position.Text);

                // Without the Keyboard option F2 starts no edit.
                CheckBox keyboard = Find<CheckBox>(sample.OptionsControl, "Keyboard (F2 key)");
                keyboard.Checked = false;
                UserInput.Key(listView, Keys.F2);
                Assert.Null(Editor<Control>(listView));
            }
        }

        [Fact]
        public void EmbeddedTeaGradeEditorSetsTheGradeOfTheCell() {
            var sample = new EmbeddedControlSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (ShowSample(sample)) {
                BetterListViewItem nilgiri = listView.Items[2];
                Assert.Equal("FOP", nilgiri.SubItems[1].Text);

                // The grade cell opens the sample's tea grade control, loaded from the cell.
                ClickCell(listView, nilgiri, 1);
                UserInput.Key(listView, Keys.F2);
                var editor = Editor<UserControl>(listView);
                Assert.NotNull(editor);
                Assert.True(Find<CheckBox>(editor, "Flowery").Checked);
                Assert.False(Find<CheckBox>(editor, "Golden").Checked);

                CheckBox golden = Find<CheckBox>(editor, "Golden");
                UserInput.Click(golden, new Point(5, 5));
                UserInput.Click(Find<Button>(editor, "Submit"), new Point(5, 5));
                Assert.Null(Editor<UserControl>(listView));
                Assert.Equal("GFOP", nilgiri.SubItems[1].Text);

                // The grade is kept with the cell: the editor opens with it again; Cancel leaves it.
                UserInput.Key(listView, Keys.F2);
                editor = Editor<UserControl>(listView);
                Assert.True(Find<CheckBox>(editor, "Golden").Checked);
                UserInput.Click(Find<CheckBox>(editor, "Pekoe"), new Point(5, 5));
                UserInput.Click(Find<Button>(editor, "Cancel"), new Point(5, 5));
                Assert.Equal("GFOP", nilgiri.SubItems[1].Text);
            }
        }

        [Fact]
        public void OverviewCheckingSubtasksUpdatesTheirTask() {
            var sample = new OverviewSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (ShowSample(sample)) {
                // The coffee machine task keeps its own 33 % (its only child is a note).
                Assert.Equal((short) 33, listView.Items[0].SubItems[3].Key);

                BetterListViewItem task = listView.Items[2];
                Assert.Equal("Fix issues no. 314 - 316", task.Text);
                Assert.Equal(CheckState.Indeterminate, task.CheckState);
                Func<BetterListViewItem, Point> box = item => UserInput.Middle(item.Bounds.BoundsCheckBox);

                // One subtask still open: the task stays indeterminate; all done: the task is checked.
                UserInput.Click(listView, box(task.ChildItems[0]));
                Assert.Equal(CheckState.Indeterminate, task.CheckState);
                UserInput.Click(listView, box(task.ChildItems[2]));
                Assert.Equal(CheckState.Checked, task.CheckState);

                // A click on the checked task would make it indeterminate; the handler unchecks it and its subtasks instead.
                UserInput.Click(listView, box(task));
                Assert.Equal(CheckState.Unchecked, task.CheckState);
                Assert.All(task.ChildItems, subtask => Assert.Equal(CheckState.Unchecked, subtask.CheckState));
            }
        }

        [Fact]
        public void ReadOnlyModeLetsItemsBeSelectedButNotEdited() {
            var sample = new ReadOnlyModeSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (ShowSample(sample)) {
                BetterListViewItem lamp = listView.Groups[0].Items[1];
                string[] before = listView.Items.Select(item => string.Join("|", item.SubItems.Select(subItem => subItem.Text))).ToArray();

                ClickCell(listView, lamp, 0);
                Assert.Equal(new[] { lamp }, listView.SelectedItems);

                // Neither F2 nor a second click on the selected item (after the double-click time) opens an editor.
                UserInput.Key(listView, Keys.F2);
                Assert.Null(Editor<Control>(listView));
                ClickCell(listView, lamp, 0);
                DateTime end = DateTime.Now.AddMilliseconds(SystemInformation.DoubleClickTime + 300);
                while (DateTime.Now < end) {
                    Application.DoEvents();
                    Thread.Sleep(20);
                }
                Assert.Null(Editor<Control>(listView));
                Assert.Equal(before, listView.Items.Select(item => string.Join("|", item.SubItems.Select(subItem => subItem.Text))).ToArray());
            }
        }
    }
}
