/*
 * Creates a list view of to-do items with different check box states and hands it to the sample
 * host together with a CheckBoxesOptionsControl bound to it. The items cover the checked,
 * indeterminate and unchecked states. One item uses radio button appearance instead of a check
 * box.
 */
using System.ComponentModel;
using System.Windows.Forms;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
    /// <summary>Sample control for three-state check boxes.</summary>
    [ToolboxItem(false)]
    [SampleControl("Three-state Check Boxes", "Main features",
        "Working with three-state check boxes. Check boxes can have a custom appearance.",
        SampleOptions.CheckBoxesContextMenu)]
    internal sealed class CheckBoxesSampleControl : SampleControl
    {
        public CheckBoxesSampleControl()
            : base(256, 256, false)
        {
            var sampleBetterListView = new BetterListView();
            sampleBetterListView.BeginUpdate();

            // Only two items set CheckState explicitly (Checked and Indeterminate), and the others
            // keep the item's default state. The last item shows that check box appearance can be
            // set per item.
            sampleBetterListView.Items.AddRange(new[]
                {
                    new BetterListViewItem("fix Fred's tablet PC"),
                    new BetterListViewItem("buy seven watermelons") {CheckState = CheckState.Checked}, new BetterListViewItem("watch the Watchmen") {CheckState = CheckState.Indeterminate}, new BetterListViewItem("set up RSS feed to get news"), new BetterListViewItem("call Mary"),
                    new BetterListViewItem("radio button appearance") {CheckBoxAppearance = BetterListViewCheckBoxAppearance.RadioButton}

                });
            sampleBetterListView.AutoSizeItemsInDetailsView = true;
            sampleBetterListView.Font = WinFormsUtils.CreateFont();

            sampleBetterListView.EndUpdate();

            // The options control gets the same list view instance, so its changes act on the
            // items created above.
            this.SetControls(sampleBetterListView,
                optionsControl: new CheckBoxesOptionsControl(sampleBetterListView));
        }
    }
}
