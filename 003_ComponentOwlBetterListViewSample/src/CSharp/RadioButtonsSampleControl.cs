/*
 * Builds a details-view questionnaire of three top-level questions, each with answer child items.
 * Every answer is drawn as a radio button instead of a check box. Only one answer per question
 * stays checked, because the ItemChecked handler unchecks the siblings of any answer that becomes
 * checked. Items can be checked but not selected.
 */
using System.ComponentModel;
using System.Windows.Forms;
using ComponentOwl.BetterListView;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp {
	[SampleControl("Radio Buttons", "Other features", "How to display radio buttons instead of check boxes.", SampleOptions.NoHorizontalScrollBars)]
	[ToolboxItem(false)]
	sealed class RadioButtonsSampleControl : SampleControl {

		public RadioButtonsSampleControl() : base(256, 272, false) {
			var listView = new BetterListView();
			listView.BeginUpdate();
			var item1 = new BetterListViewItem("How many children do you have?");
			item1.ChildItems.AddRange(new string[] { "None", "1-3.", "More than 3." });
			var item2 = new BetterListViewItem("How often do you take a shower?");
			item2.ChildItems.AddRange(new string[] { "Less than once a week.", "Every 1-2 days.", "Twice a day or more." });
			var item3 = new BetterListViewItem("Do you like pets?");
			item3.ChildItems.AddRange(new string[] { "Yes.", "No." });
			listView.Items.AddRange(new BetterListViewItem[] { item1, item2, item3 });

			// List view items are not selectable, but have custom check box appearances.
			foreach (BetterListViewItem item in listView) {
				// Level 0 is a question, which keeps the default check box; deeper levels such as
				// "None" or "1-3." are answers and get the radio-button look.
				item.CheckBoxAppearance = item.Level == 0 ? BetterListViewCheckBoxAppearance.Default : BetterListViewCheckBoxAppearance.RadioButton;
				item.Selectable = false;
			}

			// Configure the list view.
			listView.AutoSizeItemsInDetailsView = true;
			// Without check boxes enabled, neither the check boxes nor the radio-button
			// appearances set above would be shown.
			listView.CheckBoxes = BetterListViewCheckBoxes.Enabled;
			listView.View = BetterListViewView.Details;
			// When an answer is checked, the handler unchecks the other children of the same
			// parent. For example, checking "1-3." clears "None" and "More than 3.". A question
			// has no parent item, so checking it does not affect anything else.
			listView.ItemChecked += new BetterListViewItemCheckedEventHandler(BetterListViewItemChecked);
			listView.EndUpdate();
			SetControls(listView);
		}

		// Handles event that allows for custom radio button algorithm.
		private void BetterListViewItemChecked(object sender, BetterListViewItemCheckedEventArgs eventArgs) {

			// Set others check state when an item is checked.
			if (eventArgs.NewCheckState == CheckState.Checked && eventArgs.Item.ParentItem != null)
				foreach (BetterListViewItem siblingItem in eventArgs.Item.ParentItem)
					if (!ReferenceEquals(siblingItem, eventArgs.Item))
						siblingItem.Checked = false;
		}

	}
}
