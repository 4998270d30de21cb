/*
 * Builds a grouped, hierarchical details-view list with item reordering switched on and hands it
 * to the sample host together with an options control. The constructor fills the list while
 * updates are suspended, then places the top-level items into two groups. The grouping settings
 * and display mode are applied before updates resume. The same list instance is then passed both
 * as the displayed control and to the options control.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp {
    [ComponentOwl.Samples.SampleControlAttribute("Item Reordering", "Main features", "Changing item order by dragging items between themselves even within hierarchy and groups (if available).", ComponentOwl.Samples.SampleOptions.Resizable)]
    [ToolboxItem(false)]
    internal sealed class ItemReorderSampleControl : ComponentOwl.Samples.SampleControl {

        public ItemReorderSampleControl() {
            BetterListView listview = new BetterListView();
            // Suspends redrawing while groups, items and settings are added; the matching
            // EndUpdate call at the end must stay paired with this one.
            listview.BeginUpdate();
            listview.Groups.AddRange(new BetterListViewGroup[] {
                new BetterListViewGroup("First Group"),
                new BetterListViewGroup("Second Group")
            });
            listview.Items.AddRange(new BetterListViewItem[] {
                new BetterListViewItem("Alpha item"),
                new BetterListViewItem("Bravo item"),
                new BetterListViewItem("Charlie item"),
                new BetterListViewItem("Delta item"),
                new BetterListViewItem("Echo item"),
                new BetterListViewItem("Foxtrot item")
            });
            // Items[1] is "Bravo item", so it gets three children at the second level.
            listview.Items[1].ChildItems.AddRange(new BetterListViewItem[] {
                new BetterListViewItem("Golf item"),
                new BetterListViewItem("Hotel item"),
                new BetterListViewItem("India item")
            });
            listview.Items[3].ChildItems.AddRange(new BetterListViewItem[] {
                new BetterListViewItem("Juliet item"),
                new BetterListViewItem("Kilo item"),
                new BetterListViewItem("Lima item")
            });
            // ChildItems[1] of "Delta item" is "Kilo item", which creates a third level under it.
            listview.Items[3].ChildItems[1].ChildItems.AddRange(new BetterListViewItem[] {
                new BetterListViewItem("Mike item"),
                new BetterListViewItem("November item"),
                new BetterListViewItem("Oscar item")
            });
            // Only top-level items are assigned to groups here; the child items are not listed.
            listview.Groups[0].Items.AddRange(new BetterListViewItem[] {
                listview.Items[0],
                listview.Items[2],
                listview.Items[3],
                listview.Items[4],
                listview.Items[5]
            });
            // "Bravo item" alone goes to the second group, so both groups start with at least one
            // item.
            listview.Groups[1].Items.AddRange(new BetterListViewItem[] {
                listview.Items[1]
            });
            listview.AutoSizeItemsInDetailsView = true;
            listview.ItemReorderMode = BetterListViewItemReorderMode.Enabled;
            // Keeps a group displayed even when it holds no items.
            listview.ShowEmptyGroups = true;
            listview.ShowGroups = true;
            listview.View = BetterListViewView.Details;
            listview.EndUpdate();

            // The options control receives the same list instance, so its settings act on the
            // displayed list.
            base.SetControls(listview, null, new ItemReorderOptionsControl(listview));
        }
    }
}
