/*
 * Fills a list view with one default-height item followed by items of growing CustomHeight, all
 * centered, then selects every item so each row's height shows in its highlight.
 */
using System;
using System.ComponentModel;
using ComponentOwl.BetterListView;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp {
 [SampleControl("Custom Item Height", "Other features",
  "How to create items with custom height.", SampleOptions.RequiresListViewNotVirtual)]
 [ToolboxItem(false)]
 internal sealed class CustomHeightSampleControl : SampleControl {
  public CustomHeightSampleControl() {
   BetterListView listView = new BetterListView();

   listView.BeginUpdate();

   listView.Items.Add(new BetterListViewItem("default height") {
    AlignHorizontal = TextAlignmentHorizontal.Center
   });

   // Heights run 20, 25, and so on up to 65 pixels, giving ten custom items, or eleven in total
   // with the first.
   for(int itemHeight = 20; itemHeight <= 65; itemHeight += 5) {
    listView.Items.Add(new BetterListViewItem() {
     AlignHorizontal = TextAlignmentHorizontal.Center,
     CustomHeight    = itemHeight,
     Text            = String.Format("{0}  pixels", itemHeight)
    });
   }

   // Passing the whole Items collection selects all eleven items.
   listView.SelectedItems.Set(listView.Items);

   listView.AutoSizeItemsInDetailsView = true;
   listView.HideSelectionMode          = BetterListViewHideSelectionMode.Keep;

   listView.EndUpdate();

   SetControls(listView);
  }
 }
}
