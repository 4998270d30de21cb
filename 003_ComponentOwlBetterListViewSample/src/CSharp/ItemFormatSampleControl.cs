/*
 * Builds a two-column list of three parent rows, each with child rows that hold a name and a
 * quantity, and rewrites their displayed labels in a FormatItem handler. The parent label gets a
 * double-click hint while the row is collapsed. The quantity column shows "N pcs", and for a
 * parent N is the sum of its children's quantities. Changing the formatting option, expanding a
 * row or collapsing a row each call RefreshDisplayText, so the labels are formatted again. A
 * double-click on a row toggles its expansion.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
    /// <summary>
    /// Provides an item/sub-item formatting example to sample applications.
    /// </summary>
    [SampleControl("Item/Sub-Item Formatting", "Other features",
        "How to format item and sub-item labels with custom text.", SampleOptions.HasOptions)]
    [ToolboxItem(false)]
    internal sealed class ItemFormatSampleControl : SampleControl
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ItemFormatSampleControl"/> class.
        /// </summary>
        public ItemFormatSampleControl()
            : base(512, 256, false)
        {
            // BeginUpdate here is paired with EndUpdate below, so that all columns, items, fonts
            // and handlers are set up as one batch.
            BetterListView betterListView = new BetterListView();
            betterListView.BeginUpdate();

            // Define columns
            betterListView.Columns.AddRange(new[] {
                new BetterListViewColumnHeader("Item", 320) { Style = BetterListViewColumnHeaderStyle.Nonclickable },
                new BetterListViewColumnHeader("Quantity", 64) { Style = BetterListViewColumnHeaderStyle.Nonclickable } });

            // Add items
            betterListView.Items.AddRange(new[] {
                CreateItem("Acme Ultrabook ABC-123", 0),
                CreateItem("Acme Tennis Racquet", 0),
                CreateItem("Acme Camping Stove", 0) });

            // Add sub-items
            betterListView.Items[0].ChildItems.AddRange(new[] {
                CreateItem("laptop", 1), CreateItem("battery pack", 2), CreateItem("protective case", 1) });
            // The second and third parents get their children here; the first parent's children
            // are added just above.
            betterListView.Items[1].ChildItems.AddRange(new[] {
                CreateItem("racquet", 1), CreateItem("tennis balls", 6) });
            betterListView.Items[2].ChildItems.AddRange(new[] {
                CreateItem("stove", 1), CreateItem("refill cartridge", 2) });

            // The first parent stays expanded, and these two start collapsed, so only their labels
            // show the double-click hint at first.
            betterListView.Items[1].IsExpanded = false;
            betterListView.Items[2].IsExpanded = false;

            // Initialize fonts
            Font font = WinFormsUtils.CreateFont();
            // The italic font is built from the base font and is shared by every child row.
            Font italicFont = new Font(font, FontStyle.Italic);
            foreach(var item in betterListView)
            {
                // Level 0 rows are parents and become bold; any deeper row becomes italic and
                // cannot be selected.
                if(item.Level == 0)
                    item.IsBold = true;
                else
                {
                    item.Font = italicFont;
                    item.Selectable = false;
                }
            }

            // Row heights follow content in Details view, which matters here because bold and
            // italic fonts are mixed.
            betterListView.AutoSizeItemsInDetailsView = true;

            // Setup BetterListView
            betterListView.Font = font;
            betterListView.DoubleClick += ListViewDoubleClick;
            // The FormatItem handler supplies the shown text for every item and sub-item label;
            // the stored text is left as it was.
            betterListView.FormatItem += ListViewFormatItem;
            // The collapse and expand handlers refresh an item's text so that the hint appears or
            // disappears with its state.
            betterListView.ItemCollapse += ListViewItemCollapse;
            betterListView.ItemExpand += ListViewItemExpand;

            betterListView.EndUpdate();

            // Setup controls
            ItemFormatOptionsControl optionsControl = new ItemFormatOptionsControl();
            // Toggling the option refreshes every label so that the new setting takes effect at
            // once.
            optionsControl.EnableFormattingChanged += OptionsControlEnableFormattingChanged;
            SetControls(betterListView, null, optionsControl);
        }

        #endregion

        #region Private

        #region Static Functions

        /// <summary>
        /// Creates an item with the given sub-item labels.
        /// </summary>
        /// <param name="name">The item label.</param>
        /// <param name="quantity">The sub-item label.</param>
        /// <returns>A new <see cref="BetterListViewItem"/> instance.</returns>
        private static BetterListViewItem CreateItem(string name, int quantity)
        {
            // Sub-item 0 holds the name and sub-item 1 holds the quantity as text.
            BetterListViewItem item = new BetterListViewItem(new[] { name, quantity.ToString() });
            item.SubItems[1].AlignHorizontal = TextAlignmentHorizontal.Right;
            // The quantity is also stored as an int in Key, so FormatItem can sum and cast it
            // without parsing the text. The (int) casts there rely on every row being created
            // through this method.
            item.SubItems[1].Key = quantity;
            return item;
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// Handles the <see cref="ItemFormatOptionsControl.EnableFormattingChanged"/> event.
        /// </summary>
        private void OptionsControlEnableFormattingChanged(object sender, EventArgs e)
        {
            // The cast assumes that Component holds the BetterListView handed to SetControls.
            BetterListView betterListView = (BetterListView) Component;
            betterListView.BeginUpdate();
            // Every item, parent or child, is refreshed so that each label is formatted again
            // under the current setting.
            foreach(var item in betterListView)
                item.RefreshDisplayText();
            betterListView.EndUpdate();
        }

        /// <summary>
        /// Handles the <see cref="BetterListView.DoubleClick"/> event.
        /// </summary>
        private void ListViewDoubleClick(object sender, EventArgs e)
        {
            // HitTest is called with no arguments, and ItemSelection is null when the double-click
            // does not land on an item, so nothing is toggled then.
            BetterListViewHitTestInfo hit = ((BetterListView) sender).HitTest();
            if(hit.ItemSelection != null)
                hit.ItemSelection.IsExpanded = !hit.ItemSelection.IsExpanded;
        }

        /// <summary>
        /// Handles the <see cref="BetterListView.FormatItem"/> event.
        /// </summary>
        private void ListViewFormatItem(object sender, BetterListViewFormatItemEventArgs eventArgs)
        {
            // Create custom text for item and sub-item labels if enabled
            if((OptionsControl != null) && (!((ItemFormatOptionsControl) OptionsControl).EnableFormatting))
                return;
            // Execution reaches this point only when formatting is on or there is no options
            // control; column indices other than 0 and 1 keep their text.
            switch(eventArgs.SubItemIndex)
            {
                // An expanded item leaves NewText unset and so shows its plain label.
                case 0:
                    // Add additional instruction to double-click to expand items with child items
                    if(!eventArgs.Item.IsExpanded)
                        eventArgs.NewText = string.Format("{0} (double-click to expand)", eventArgs.CurrentText);
                    break;

                case 1:
                    // Calculate total item quantity and add "pcs" to numbers
                    int quantity = 0;
                    // A parent's quantity is the sum of its children's keys, so the first parent
                    // gives 1 + 2 + 1 = 4 and shows "4 pcs". A child shows its own key.
                    if(eventArgs.Item.Level == 0)
                    {
                        foreach(BetterListViewItem child in eventArgs.Item.ChildItems)
                            quantity += (int) child.SubItems[1].Key;
                    }
                    else
                        quantity = (int) eventArgs.Item.SubItems[1].Key;
                    // The replacement text is set for both parents and children, for example "2
                    // pcs" for a child with a quantity of 2.
                    eventArgs.NewText = string.Format("{0} pcs", quantity);
                    break;
            }
        }

        /// <summary>
        /// Handles the <see cref="BetterListView.ItemCollapse"/> event.
        /// </summary>
        private void ListViewItemCollapse(object sender, BetterListViewItemCollapseEventArgs eventArgs)
        {
            // Collapsing changes IsExpanded, so the label is refreshed to bring back the
            // double-click hint.
            eventArgs.Item.RefreshDisplayText();
        }

        /// <summary>
        /// Handles the <see cref="BetterListView.ItemExpand"/> event.
        /// </summary>
        private void ListViewItemExpand(object sender, BetterListViewItemExpandEventArgs eventArgs)
        {
            // Expanding changes IsExpanded, so the label is refreshed to drop the double-click
            // hint.
            eventArgs.Item.RefreshDisplayText();
        }

        #endregion

        #endregion
    }
}
