/*
 * Provides a button that makes the items of the attached InvisibleItemListView visible again.
 */
using System;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
	[System.ComponentModel.ToolboxItem(false)]
	internal sealed partial class InvisibleItemsOptionsControl: UserControl {

		#region Fields
		private readonly InvisibleItemListView listView;
		#endregion

		#region Constructor
		public InvisibleItemsOptionsControl() {
			this.InitializeComponent();
		}

		public InvisibleItemsOptionsControl(InvisibleItemListView listView) : this() {
			this.listView = listView;
		}
		#endregion // Constructor

		#region Event handlers
		/// <summary>
		/// Sets Visible to true and clears Tag for each item in Items, all inside one
		/// BeginUpdate/EndUpdate batch so the list redraws once.
		/// </summary>
		private void ButtonReshowClick(object sender, EventArgs e) {
			this.listView.BeginUpdate();
			foreach (BetterListViewItem item in this.listView.Items) {
				item.Visible			= true;
				item.Tag				= null;
			}
			this.listView.EndUpdate();
		}
		#endregion // Event handlers
	}
}
