using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
    /// <summary>
    /// Sample control that demonstrates how to use sub-item check boxes.
    /// </summary>
    [SampleControlAttribute("Sub-item Check Boxes", "Main features", "How to display check boxes in sub-items.", SampleOptions.HideCode)]
    [System.ComponentModel.ToolboxItem(false)]
    internal sealed class SubItemCheckBoxesSampleControl : SampleControl
    {
        /// <summary>
        /// Row 0 has an enabled check box and a disabled, pre-checked one. Row 1 has a check box,
        /// an enabled radio button and a disabled radio button. Sub-items without
        /// CheckBoxAppearance set show only text.
        /// </summary>
        public SubItemCheckBoxesSampleControl()
            : base(528, 128, false)
        {
            BetterListView betterListView1 = new BetterListView();
            // Everything up to the matching EndUpdate call below is one batch of column and item
            // changes.
            betterListView1.BeginUpdate();
            // Set up the control.
            // Create a group of four columns.
            betterListView1.Columns.AddRange(new string[] { "first column", "second column", "third column", "fourth column" });
            // Set up a group of two items, which will turn into rows in the control.
            betterListView1.Items.AddRange(new[]
            {
                // Create items.
                new BetterListViewItem{ Text = "sub-item check boxes" },
                new BetterListViewItem{ Text = "sub-item radio buttons" },
            });
            // Set up a group of four sub-items for the first item.
            betterListView1.Items[0].SubItems.AddRange(new[]
            {
                // Create sub-items.
                new BetterListViewSubItem { CheckBoxAppearance = BetterListViewCheckBoxAppearance.CheckBox, Text = "0-0" },
                new BetterListViewSubItem { CheckBoxAppearance = BetterListViewCheckBoxAppearance.CheckBox, Checked = true, CheckEnabled = false,  Text = "0-1"},
                new BetterListViewSubItem { Text = "0-2" },
                new BetterListViewSubItem { Text = "0-3" }
            });
            // Set up a group of four sub-items for the second item.
            betterListView1.Items[1].SubItems.AddRange(new[]
            {
                // Create sub-items.
                new BetterListViewSubItem { CheckBoxAppearance = BetterListViewCheckBoxAppearance.CheckBox, Text = "1-0" },
                new BetterListViewSubItem { CheckBoxAppearance = BetterListViewCheckBoxAppearance.RadioButton, Text = "1-1"},
                new BetterListViewSubItem { CheckBoxAppearance = BetterListViewCheckBoxAppearance.RadioButton, CheckEnabled = false, Text = "1-2" },
                new BetterListViewSubItem { Text = "1-3" }
            });

            betterListView1.EndUpdate();

            // Null is passed for both the content panel and the options panel, unlike the sorting
            // sample.
            this.SetControls(betterListView1, null, null);
        }
    }
}
