/*
 * Shows a grouped, three-column purchase list in read-only mode, so its data can be viewed but not
 * edited. CreateItem builds each data row, with the quantity centered and the cost right-aligned
 * as en-US currency. The second group ends with a non-selectable spacer row and then a bold total
 * row. A DrawItem handler finds the spacer by its non-null Tag and paints a thin gradient line
 * through it.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using ComponentOwl.BetterListView;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp {

	[SampleControl("Read-only Mode", "Main features", "Showing control in enabled, but read-only mode (data can be viewed, but not edited).")]
	[ToolboxItem(false)]
	sealed class ReadOnlyModeSampleControl : SampleControl {

		public ReadOnlyModeSampleControl() {
			var listView = new BetterListView();
			listView.BeginUpdate();
			listView.Columns.AddRange(new BetterListViewColumnHeader[] { new BetterListViewColumnHeader("Item", 256), new BetterListViewColumnHeader("Quantity", 96), new BetterListViewColumnHeader("Cost", 96) });
			listView.Columns[0].AlignHorizontal = TextAlignmentHorizontal.Center;
			listView.Columns[1].AlignHorizontal = TextAlignmentHorizontal.Center;
			listView.Columns[2].AlignHorizontal = TextAlignmentHorizontal.Center;
			listView.Groups.AddRange(new String[] { "IT Department", "Sales Department" });
			listView.Groups[0].Items.AddRange(new BetterListViewItem[] { CreateItem("Latte Macchiato (coffee)", 7, 65F), CreateItem("Table lamp", 3, 240F) });
			// Only the spacer is given a Tag, which is how BetterListViewDrawItem tells it apart
			// from rows made by CreateItem. It is not selectable because it holds no data.
			listView.Groups[1].Items.AddRange(new BetterListViewItem[] { CreateItem("SuperSlim Keyboard PRO", 2, 230F), CreateItem("Management Warrior III", 4, 1670F), new BetterListViewItem() { Selectable = false, Tag = new object() }, CreateItem("Total", 16, 8315F) });
			// Index 3 in this group is the "Total" row: the keyboard is 0, "Management Warrior
			// III" is 1, the spacer is 2 and the total is 3.
			listView.Groups[1].Items[3].Font = WinFormsUtils.CreateFont(12F, FontStyle.Bold);
			listView.Font = WinFormsUtils.CreateFont();
			listView.ReadOnly = true;
			listView.ShowGroups = true;
			listView.EndUpdate();
			// The handler draws after the default drawing and returns early for every item without
			// a Tag.
			listView.DrawItem += new BetterListViewDrawItemEventHandler(BetterListViewDrawItem);
			SetControls(listView);
		}

		// Draws a separator line in the spacer item above the total.
		private void BetterListViewDrawItem(object sender, BetterListViewDrawItemEventArgs eventArgs) {

			// Only the spacer item has a tag.
			if (eventArgs.Item.Tag == null) return;

			// Draw horizontal gradient line.
			Brush backgroundBrush = new LinearGradientBrush(eventArgs.ItemBounds.BoundsOuter, Color.FromArgb(64, SystemColors.ControlText), Color.Transparent, LinearGradientMode.Horizontal);
			// The line is 1 pixel tall and sits at the vertical middle of the row; for example,
			// Top 100 and Bottom 120 give y = 110. It fades from dark to transparent from left to
			// right.
			eventArgs.Graphics.FillRectangle(backgroundBrush, eventArgs.ItemBounds.BoundsOuter.Left, (eventArgs.ItemBounds.BoundsOuter.Top + eventArgs.ItemBounds.BoundsOuter.Bottom) >> 1, eventArgs.ItemBounds.BoundsOuter.Width, 1);
			backgroundBrush.Dispose();
		}

		// Creates a new item with specified values.
		private static BetterListViewItem CreateItem(string itemName, byte quantity, float cost) {
			var item = new BetterListViewItem(itemName);
			// The fixed en-US culture formats a cost of 240F as "$240.00" whatever the machine's
			// culture. A byte quantity limits values to 0–255.
			item.SubItems.AddRange(new BetterListViewSubItem[] { new BetterListViewSubItem(quantity.ToString()) { AlignHorizontal = TextAlignmentHorizontal.Center }, new BetterListViewSubItem(cost.ToString("C", CultureInfo.GetCultureInfo("en-US"))) { AlignHorizontal = TextAlignmentHorizontal.Right } });
			return item;
		}

	}
}
