/*
 * Builds a panel of options that drives the insertion mark of the BetterListView passed to the
 * constructor. The constructor fills the view list from the enum names and pushes default values
 * into the child controls while isUpdating silences their change handlers. It then calls
 * UpdateView once. After that, every change to any control calls UpdateView, which reads all five
 * current values back from the controls and rebuilds the view and a new insertion mark inside one
 * BeginUpdate/EndUpdate batch.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp {
	[System.ComponentModel.ToolboxItem(false)]
	internal sealed partial class InsertionMarkOptionsControl: UserControl {

		// Defaults
		// ========
		private const BetterListViewView DefaultView = BetterListViewView.Details;
		private const InsertionMarkPlacement DefaultInsertionMarkPlacement = InsertionMarkPlacement.AfterFirstItem;
		private const bool DefaultCustomColor = false;
		private const bool DefaultEnabled = true;
		private const int DefaultOffset = 0;

		#region Fields
		/// <summary>
		/// Set only by the parameterized constructor and read by UpdateView on every change.
		/// </summary>
		private readonly BetterListView listView;
		/// <summary>
		/// True only while the constructor pushes default values into the controls, so that each
		/// assignment does not call UpdateView before setup is finished; being readonly, it can
		/// change only inside constructors and stays false afterwards.
		/// </summary>
		private readonly bool isUpdating;
		#endregion

		#region UI properties
		// View
		private BetterListViewView CurrentView {
			// Casts the selected index straight to the enum, so item i must be the member with
			// value i; an index of -1 (no selection) gives a value that no listed member has.
			get { return (BetterListViewView)this.comboBoxView.SelectedIndex; }
			set { this.comboBoxView.SelectedIndex = (int)value; }
		}

		// Insertion mark placement
		private InsertionMarkPlacement CurrentInsertionMarkPlacement {
			// Same direct cast as CurrentView, so the six designer items must stay in the order of
			// the InsertionMarkPlacement values.
			get { return (InsertionMarkPlacement)this.comboBoxInsertionMarkPlacement.SelectedIndex; }
			set { this.comboBoxInsertionMarkPlacement.SelectedIndex = (int)value; }
		}

		// Custom color
		private bool CurrentCustomColor {
			get { return this.checkBoxCustomColor.Checked; }
			set { this.checkBoxCustomColor.Checked = value; }
		}

		// Enabled
		private bool CurrentEnabled {
			get { return this.checkBoxEnabled.Checked; }
			set { this.checkBoxEnabled.Checked = value; }
		}

		// Offset
		private int CurrentOffset {
			get { return this.trackBarInsertionMarkOffset.Value; }
			// The designer limits the track bar to 0 through 64, and a TrackBar throws when Value
			// is set outside its range.
			set { this.trackBarInsertionMarkOffset.Value = value; }
		}
		#endregion

		/// <summary>
		/// Builds only the child controls; no list view is attached, and no defaults or view update
		/// are applied.
		/// </summary>
		public InsertionMarkOptionsControl() {
			this.InitializeComponent();
		}

		public InsertionMarkOptionsControl(BetterListView listView) {

			// References
			// ==========
			this.listView = listView;

			// Initialize component
			// ====================
			this.InitializeComponent();

			// Update UI
			// =========
			this.isUpdating = true;

			// View
			this.comboBoxView.BeginUpdate();
			// Enum.GetNames lists names in value order, which lines index i up with value i for
			// the cast in CurrentView.
			foreach (var value in Enum.GetNames(typeof(BetterListViewView))) {
				this.comboBoxView.Items.Add(value);
			}
			this.comboBoxView.EndUpdate();
			this.CurrentView								= DefaultView;

			// Other
			this.CurrentInsertionMarkPlacement				= DefaultInsertionMarkPlacement;
			this.CurrentCustomColor							= DefaultCustomColor;
			this.CurrentEnabled								= DefaultEnabled;
			this.CurrentOffset								= DefaultOffset;

			// Cleared before the single UpdateView call, which applies all defaults together;
			// later user changes then reach the handlers.
			this.isUpdating									= false;

			// Update view
			// ===========
			this.UpdateView();
		}

		// Events
		// ======
		private void ComboBoxViewOnSelectedIndexChanged(object sender, EventArgs eventArgs) {
			// All five handlers share this guard and do the same thing: rebuild everything from
			// the current control values rather than apply only the changed setting.
			if (this.isUpdating) {
				return;
			}
			this.UpdateView();
		}

		private void ComboBoxPlacementOnSelectedIndexChanged(object sender, EventArgs eventArgs) {
			if (this.isUpdating) {
				return;
			}
			this.UpdateView();
		}

		private void CheckBoxCustomColorOnCheckedChanged(object sender, EventArgs eventArgs) {
			if (this.isUpdating) {
				return;
			}
			this.UpdateView();
		}

		private void CheckBoxEnabledOnCheckedChanged(object sender, EventArgs eventArgs) {
			if (this.isUpdating) {
				return;
			}
			this.UpdateView();
		}

		private void TrackBarInsertionMarkOffsetValueChanged(object sender, EventArgs e) {
			if (this.isUpdating) {
				return;
			}
			this.UpdateView();
		}

		private void UpdateView() {

			// Suspend layout
			// ==============
			this.listView.BeginUpdate();

			// Set view
			// ========
			this.listView.View								= this.CurrentView;

			// Sets the insertion mark
			// =======================
			BetterListViewInsertionLocation insertionLocation;
			// Each case targets a fixed position, so the list needs a group, two top-level items,
			// and a second child under Items[1] that has a child of its own. For example,
			// AfterFirstItem puts the mark after Items[0], using the track bar value as the
			// offset.
			switch (CurrentInsertionMarkPlacement) {
				case InsertionMarkPlacement.InsideGroup:
					insertionLocation = new BetterListViewInsertionLocation( listView.Groups[0].Address, BetterListViewDropPart.Item, -1, this.CurrentOffset);
					break;
				case InsertionMarkPlacement.AfterFirstItem:
					insertionLocation = new BetterListViewInsertionLocation( listView.Items[0].Address, BetterListViewDropPart.AfterItem, 0, this.CurrentOffset);
					break;
				case InsertionMarkPlacement.InsideFirstItem:
					insertionLocation = new BetterListViewInsertionLocation( listView.Items[0].Address, BetterListViewDropPart.Item, 0, this.CurrentOffset);
					break;
				case InsertionMarkPlacement.BeforeFirstChild:
					insertionLocation = new BetterListViewInsertionLocation( listView.Items[1].ChildItems[0].Address, BetterListViewDropPart.BeforeItem, 0, this.CurrentOffset);
					break;
				case InsertionMarkPlacement.AfterLastChildLevel1:
					insertionLocation = new BetterListViewInsertionLocation( listView.Items[1].ChildItems[1].ChildItems[0].Address, BetterListViewDropPart.AfterItem, 1, this.CurrentOffset);
					break;
				// Uses the same target item as the level 1 case; the two differ only in the third
				// argument, which is 0 here instead of 1.
				case InsertionMarkPlacement.AfterLastChildLevel0:
					insertionLocation = new BetterListViewInsertionLocation( listView.Items[1].ChildItems[1].ChildItems[0].Address, BetterListViewDropPart.AfterItem, 0, this.CurrentOffset);
					break;
				default:
					// Reached when the selected index matches no listed placement, such as -1 when
					// nothing is selected.
					throw new ApplicationException(string.Format("Unknown insertion mark placement: '{0}'.", this.CurrentInsertionMarkPlacement));
			}
			// The custom color is Blue with alpha 128 out of 255, which makes it half transparent;
			// otherwise Color.Empty is passed.
			Color color = CurrentCustomColor ? Color.FromArgb(128, Color.Blue) : Color.Empty;
			// A new mark object is assigned on each call, combining the location, the color and
			// the Enabled check box.
			listView.InsertionMark = new BetterListViewInsertionMark(insertionLocation, color, this.CurrentEnabled);

			// Resume layout
			// =============
			this.listView.EndUpdate();
		}
	}
}
