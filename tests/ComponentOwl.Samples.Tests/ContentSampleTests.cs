using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ComponentOwl.BetterListView;
using ComponentOwl.BetterListView.Samples.CSharp;
using Xunit;

namespace ComponentOwl.Samples.Tests {
    /// <summary>
    /// The Data Binding and Save/Load Content samples, driven through their own controls.
    /// </summary>
    public class ContentSampleTests {
        private static Form Show(SampleControl sample) {
            var form = new Form { Width = 1100, Height = 800 };
            var panel = new FlowLayoutPanel { Dock = DockStyle.Fill };
            form.Controls.Add(panel);
            panel.Controls.Add(sample.ContentControl);
            if (sample.OptionsControl != null)
                panel.Controls.Add(sample.OptionsControl);
            form.Show();
            Application.DoEvents();
            return form;
        }

        private static string[] Row(BetterListViewItem item) {
            return item.SubItems.Select(subItem => subItem.Text).ToArray();
        }

        // Runs the action; a modal dialog that it opens (a rejected edit's message box) is closed and its caption returned.
        private static List<string> CloseDialogs(Form owner, Action action) {
            var captions = new List<string>();
            using (var timer = new Timer { Interval = 100 }) {
                timer.Tick += delegate {
                    foreach (Form dialog in Application.OpenForms.Cast<Form>().Where(f => f != owner && f.Modal).ToList()) {
                        captions.Add(dialog.Text);
                        dialog.Close();
                    }
                };
                timer.Start();
                action();
                Application.DoEvents();
            }
            return captions;
        }

        // Accepts a new label for the sub-item in the editor the list opens.
        private static void Edit(BetterListView.BetterListView listView, Action beginEdit, string label) {
            beginEdit();
            TextBox editor = listView.Controls.OfType<TextBox>().Single();
            editor.Text = label;
            UserInput.Key(editor, Keys.Enter);
        }

        [Fact]
        public void DataBindingShowsEachSourceAndWritesEditsBack() {
            var sample = new DataBindSampleControl();
            using (Form form = Show(sample)) {
                var listView = (BetterListView.BetterListView) sample.Component;
                DataGridView grid = GalleryTests.Find<DataGridView>(sample.ContentControl).Single();
                Func<string, RadioButton> source = text => GalleryTests.Find<RadioButton>(sample.OptionsControl).Single(button => button.Text == text);

                // The default source, List<Person>, with the sample's own columns.
                Assert.Equal(new[] { "Person Name", "Person age (years)", "Male/Female" }, Enumerable.Range(0, listView.Columns.Count).Select(column => listView.Columns[column].Text));
                Assert.Equal(new[] { "Lucy Linsey", "67", "Female" }, Row(listView.Items[0]));
                // An age the source cannot take is refused there (a user picks ages from the sample's list of
                // 20 to 80; one it cannot convert is put into that list here); the item shows the kept age.
                UserInput.DoubleClick(listView, UserInput.Middle(listView.Items[0].Bounds.SubItemBounds[1].BoundsText));
                var ages = listView.Controls.OfType<BetterListViewComboBoxEmbeddedControl>().Single();
                ages.SelectedIndex = ages.Items.Add("abc");
                UserInput.Key(ages, Keys.Enter);
                Assert.Equal(new[] { "Lucy Linsey", "67", "Female" }, Row(listView.Items[0]));

                source("String[]").Checked = true;
                var array = (string[]) listView.DataSource;
                Assert.Equal(array, listView.Items.Select(item => item.Text));
                Assert.Equal(new[] { "Amoeba", "6" }, Row(listView.Items[0]));
                // An edit through the list re-reads its row: the length follows, and sorting by the text puts it last.
                ((CurrencyManager) listView.BindingContext[array]).Position = 1;
                Edit(listView, listView.BeginEdit, "Kiwifruit");
                Assert.Equal(new[] { "Kiwifruit", "9" }, Row(listView.Items[1]));
                UserInput.Click(listView, UserInput.Middle(listView.GetBounds(listView.Columns[0]).BoundsOuter));
                Assert.Equal(new[] { "Amoeba", "Center", "Data", "Elephant", "Fast", "Gender", "Kiwifruit" }, listView.Items.Select(item => item.Text));

                source("DataTable").Checked = true;
                var table = (DataTable) listView.DataSource;
                Assert.Equal(table.Rows.Count, listView.Items.Count);
                Assert.Equal(new[] { "Sales Representative", "Anna Kowalska", "Baltic Trading Co.", "Poland" }, Row(listView.Items[0]));
                // An edit of the first row, whose edit the currency manager still holds open: the sort sees the new text.
                Edit(listView, listView.BeginEdit, "Accountant");
                UserInput.Click(listView, UserInput.Middle(listView.GetBounds(listView.Columns[0]).BoundsOuter));
                Assert.Equal("Accountant", listView.Items[0].Text);
                // Add in the sorted table opens the new row, sorted first, so the label reaches that row alone.
                Func<string, Button> button = name => GalleryTests.Find<Button>(sample.ContentControl).Single(found => found.Name == name);
                object[] titles = table.Rows.Cast<DataRow>().Select(row => row["ContactTitle"]).ToArray();
                Edit(listView, button("buttonAddListView").PerformClick, "Zed");
                Assert.Equal(titles.Concat(new object[] { "Zed" }), table.Rows.Cast<DataRow>().Select(row => row["ContactTitle"]));
                // Remove takes all three selected rows.
                listView.SelectedIndices.Set(new[] { 0, 1, 2 });
                string[][] kept = listView.Items.Skip(3).Select(Row).ToArray();
                button("buttonRemoveListView").PerformClick();
                Assert.Equal(kept, listView.Items.Select(Row));

                source("DataView").Checked = true;
                var view = (DataView) listView.DataSource;
                Assert.Same(view, grid.DataSource);
                Assert.Equal(view.Count, listView.Items.Count);
                Assert.Equal(new[] { "XGA", "eXtended Graphics Array", "4:3", "5.64" }, Row(listView.Items[0]));

                // The selection follows the currency manager's position.
                var currencyManager = (CurrencyManager) listView.BindingContext[view];
                currencyManager.Position = 2;
                Assert.Equal(new[] { listView.Items[2] }, listView.SelectedItems);

                // An accepted edit reaches the bound row; a valid aspect ratio text passes the sample's validation.
                Edit(listView, listView.BeginEdit, "WXGA-2");
                Assert.Equal("WXGA-2", view[2]["Code"]);
                BetterListViewSubItem aspectRatio = listView.Items[2].SubItems[2];
                // The sample edits on a double click (its LabelEditActivation), here on the aspect ratio cell.
                Rectangle aspectRatioText = aspectRatio.Item.Bounds.SubItemBounds[2].BoundsText;
                Point aspectRatioCell = new Point(aspectRatioText.Left + aspectRatioText.Width / 2, aspectRatioText.Top + aspectRatioText.Height / 2);
                List<string> dialogs = CloseDialogs(form, () => Edit(listView, () => UserInput.DoubleClick(listView, aspectRatioCell), "16:10"));
                Assert.Empty(dialogs);
                Assert.Equal("16:10", view[2]["AspectRatioDisplay"]);
                Assert.Equal("16:10", grid.Rows[2].Cells["AspectRatioDisplay"].Value);

                // The last column lies past the right edge; the editor moved on to it with Right scrolls it
                // into view, header and cells together, and the sample refuses a text that is no number.
                BetterListViewColumnHeader users = listView.Columns[3];
                string usersShare = listView.Items[2].SubItems[3].Text;
                Assert.True(listView.GetBounds(users).BoundsOuter.Right > listView.ClientSize.Width);
                UserInput.DoubleClick(listView, aspectRatioCell);
                TextBox cellEditor = listView.Controls.OfType<TextBox>().Single();
                cellEditor.Select(cellEditor.TextLength, 0);
                UserInput.Key(cellEditor, Keys.Right);
                Rectangle header = listView.GetBounds(users).BoundsOuter;
                Assert.InRange(header.Right, header.Width, listView.ClientSize.Width);
                Assert.Equal(header.Left, listView.Items[2].Bounds.SubItemBounds[3].BoundsOuter.Left);
                Assert.Equal(new[] { "Label Edit" }, CloseDialogs(form, () => Edit(listView, () => { }, "many")));
                Assert.Equal(usersShare, listView.Items[2].SubItems[3].Text);

                // Bound columns: the enum column shows the enum's names, as the grid does.
                GalleryTests.Find<ComboBox>(sample.OptionsControl).Single().SelectedIndex = 1;
                Assert.Equal(new[] { "XGA", "eXtended Graphics Array", "Ratio4_3", "5.64", "4:3" }, Row(listView.Items[0]));

                // Without columns, the person list edits the name in a text box.
                source("List<Person>").Checked = true;
                GalleryTests.Find<ComboBox>(sample.OptionsControl).Single().SelectedIndex = 0;
                Edit(listView, () => UserInput.DoubleClick(listView, UserInput.Middle(listView.Items[0].Bounds.BoundsOuter)), "Lucy L");
                Assert.Equal("Lucy L", ((List<Person>) listView.DataSource)[0].Name);
            }
        }

        // Columns, groups and items (depth-first) with the properties the sample sets.
        private static List<string> Describe(BetterListView.BetterListView listView) {
            var lines = new List<string>();
            foreach (BetterListViewColumnHeader column in listView.Columns)
                lines.Add("column " + column.Text + " " + column.Width + " " + column.Font);
            foreach (BetterListViewGroup group in listView.Groups)
                lines.Add("group " + group.Header + ": " + string.Join(", ", group.Items.Select(item => item.Text)));
            foreach (BetterListViewItem item in listView)
                lines.Add("item " + item.Level + " " + item.Selectable + " " + item.AllowShowExpandButton + " " + item.ForeColor.ToArgb() + " " +
                    string.Join(" | ", item.SubItems.Select(subItem => subItem.Text + " " + subItem.Font + " " + subItem.ForeColor.ToArgb() + " " + subItem.AlignHorizontal)));
            return lines;
        }

        [Fact]
        public void SaveLoadRestoresTheListFromXmlAndBinary() {
            var sample = new SaveLoadSampleControl();
            using (Show(sample)) {
                var content = (SaveLoadSampleContentControl) sample.ContentControl;
                BetterListView.BetterListView listView = content.ListView;
                List<string> original = Describe(listView);
                Assert.Contains(original, line => line.StartsWith("item 1 False ") && line.Contains("Recommended wine"));
                Assert.Contains("group White Wine: Chardonnay, Sauvignon Blanc, Riesling", original);

                // The sample's buttons: save into its buffer (the list is cleared), then load it back.
                Func<string, object> field = name => typeof(SaveLoadSampleContentControl).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(content);
                var textBox = (TextBox) field("textBoxContent");
                foreach (int format in new[] { 0, 1 }) {
                    ((ComboBox) field("comboBoxSave")).SelectedIndex = format;
                    ((Button) field("buttonSave")).PerformClick();
                    Assert.Equal(0, listView.Columns.Count + listView.Groups.Count + listView.Items.Count);
                    Assert.NotEqual("", textBox.Text);
                    ((ComboBox) field("comboBoxLoad")).SelectedIndex = 0;
                    ((Button) field("buttonLoad")).PerformClick();
                    Assert.Equal(original, Describe(listView));
                }

                // Files, as the sample's "Save to file..." and "Load from file..." write and read them.
                string folder = Path.Combine(Path.GetTempPath(), "ContentSampleTests-" + Guid.NewGuid().ToString("N"));
                Directory.CreateDirectory(folder);
                try {
                    listView.SaveContentXml(Path.Combine(folder, "content.xml"));
                    listView.SaveContentBinary(Path.Combine(folder, "content.dat"));
                    listView.Clear();
                    listView.LoadContentXml(Path.Combine(folder, "content.xml"));
                    Assert.Equal(original, Describe(listView));
                    listView.Clear();
                    listView.LoadContentBinary(Path.Combine(folder, "content.dat"));
                    Assert.Equal(original, Describe(listView));

                    // A file that is not such content throws what the sample catches and shows (ex.Message); the list stays.
                    File.WriteAllText(Path.Combine(folder, "other.xml"), "<notes><note>not list content</note></notes>");
                    File.WriteAllText(Path.Combine(folder, "other.dat"), "not list content");
                    Exception xmlError = Record.Exception(() => listView.LoadContentXml(Path.Combine(folder, "other.xml")));
                    Exception binaryError = Record.Exception(() => listView.LoadContentBinary(Path.Combine(folder, "other.dat")));
                    Assert.NotEmpty(xmlError.Message);
                    Assert.NotEmpty(binaryError.Message);
                    Assert.Equal(original, Describe(listView));
                }
                finally {
                    Directory.Delete(folder, true);
                }
            }
        }
    }
}
