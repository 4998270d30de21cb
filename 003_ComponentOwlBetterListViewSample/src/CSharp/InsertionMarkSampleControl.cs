using System.Collections.Generic;
using System.Windows.Forms;
using ComponentOwl.Samples;
using System.ComponentModel;
using ComponentOwl.BetterListView;


namespace ComponentOwl.BetterListView.Samples.CSharp
{
    /// <summary>
    /// Sample for displaying the insertion mark.
    /// </summary>
    [SampleControl("Insertion Mark", "Other features", "Displaying insertion mark between items or within item hierarchy (if available).")]
    [ToolboxItem(false)]
    internal sealed class InsertionMarkSampleControl : SampleControl
    {
        /// <summary>
        /// Creates a new instance of this class.
        /// </summary>
        public InsertionMarkSampleControl()
          : base(512, 256, false)
        {
            BetterListView listview = new BetterListView();

            listview.BeginUpdate();

            listview.Groups.Add("Group");

            listview.Items.Add("First item");
            listview.Items.Add("Second item");
            // The second item gets two children, and its second child gets a child of its own.
            // This gives three levels in which the insertion mark can appear.
            listview.Items[1].ChildItems.Add("First child item");
            listview.Items[1].ChildItems.Add("Second child item");
            listview.Items[1].ChildItems[1].ChildItems.Add("Last child item");
            // Only the two top-level items are placed in the single group.
            listview.Groups[0].Items.AddRange(listview.Items);

            listview.AutoSizeItemsInDetailsView = true;
            listview.Font = WinFormsUtils.CreateFont();
            // painting full row selection will allow to show the insertion mark
            listview.FullRowSelect = true;

            // The group and the item hierarchy are shown in details view.
            listview.ShowGroups = true;
            listview.View = BetterListViewView.Details;

            listview.EndUpdate();

            // set controls from this CustomSampleControl
            SetControls(listview, null, new InsertionMarkOptionsControl(listview));
        }
    }
}
