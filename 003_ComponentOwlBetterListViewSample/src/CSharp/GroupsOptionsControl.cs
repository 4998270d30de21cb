/*
 * Keeps a BetterListView's grouping settings in step with a panel of check boxes, radio buttons
 * and a view combo. Each Current* property reads or writes the controls themselves, so the
 * controls are the only store of the chosen settings. The list-view constructor fills the combo,
 * writes the default values through those properties while the isUpdating flag is raised, then
 * calls UpdateView once. After that, every control event calls UpdateView, which reads all
 * Current* values, applies them to the list view in one update batch, and enables or disables the
 * dependent controls.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
	[ToolboxItem(false)]
	internal sealed partial class GroupsOptionsControl : UserControl
	{
		private const Boolean DefaultShowGroups = true;
		private const Boolean DefaultShowEmptyGroups = false;
		private const Boolean DefaultShowExpandButtons = true;
		private const Boolean DefaultShowDefaultGroupHeader = true;
		private const GroupLayout DefaultGroupLayout = GroupLayout.Vertical;
		private const BetterListViewView DefaultView = BetterListViewView.LargeIcon;
		/// <summary>
		/// Through the CurrentGroupHeaderBehavior setter this checks the selectable-and-focusable
		/// keyboard radio and all three mouse and highlight boxes.
		/// </summary>
		private const BetterListViewGroupHeaderBehavior DefaultGroupHeaderBehavior = BetterListViewGroupHeaderBehavior.KeyboardSelectableFocusable | BetterListViewGroupHeaderBehavior.MouseFocusable | BetterListViewGroupHeaderBehavior.MouseSelectable | BetterListViewGroupHeaderBehavior.DisplayHighlight;
		private readonly BetterListView listView;
		/// <summary>
		/// Raised only inside the list-view constructor, so handlers that fire while defaults are
		/// written skip UpdateView; being readonly, it stays false once construction ends.
		/// </summary>
		private readonly Boolean isUpdating;

		private Boolean CurrentShowGroups
		{
			get { return this.checkBoxShowGroups.Checked; }
			set { this.checkBoxShowGroups.Checked = value; }
		}

		private Boolean CurrentShowEmptyGroups
		{
			get { return this.checkBoxShowEmptyGroups.Checked; }
			set { this.checkBoxShowEmptyGroups.Checked = value; }
		}

		private Boolean CurrentShowExpandButtons
		{
			get { return this.checkBoxShowExpandButtons.Checked; }
			set { this.checkBoxShowExpandButtons.Checked = value; }
		}

		private Boolean CurrentShowDefaultGroupHeader
		{
			get { return this.checkBoxShowDefaultGroupHeader.Checked; }
			set { this.checkBoxShowDefaultGroupHeader.Checked = value; }
		}

		private GroupLayout CurrentGroupLayout
		{
			get
			{
				// Vertical wins over Horizontal, and any state with neither of them checked reads
				// as Custom.
				if (this.radioButtonGroupLayoutVertical.Checked) return GroupLayout.Vertical;
				if (this.radioButtonGroupLayoutHorizontal.Checked) return GroupLayout.Horizontal;
				return GroupLayout.Custom;
			}
			set
			{
				// Any value other than Vertical or Horizontal checks the Custom radio, which
				// mirrors the getter.
				if (value == GroupLayout.Vertical) this.radioButtonGroupLayoutVertical.Checked = true;
				else if (value == GroupLayout.Horizontal) this.radioButtonGroupLayoutHorizontal.Checked = true;
				else this.radioButtonGroupLayoutCustom.Checked = true;
			}
		}

		private BetterListViewView CurrentView
		{
			// The combo index is cast straight to the enum, so the item order filled by the
			// constructor must line up with the enum's values.
			get { return ((BetterListViewView) this.comboBoxView.SelectedIndex); }
			set { this.comboBoxView.SelectedIndex = ((Int32) value); }
		}

		private BetterListViewGroupHeaderBehavior CurrentGroupHeaderBehavior
		{
			get
			{
				// The keyboard-inactive radio adds no flag, so with it chosen the keyboard part of
				// the result stays None.
				var currentBehavior = BetterListViewGroupHeaderBehavior.None;
				if (this.radioButtonGroupHeaderBehaviorKeyboardFocusable.Checked)
					currentBehavior |= BetterListViewGroupHeaderBehavior.KeyboardFocusable;
				if (this.radioButtonGroupHeaderBehaviorKeyboardSelectableFocusable.Checked)
					currentBehavior |= BetterListViewGroupHeaderBehavior.KeyboardSelectableFocusable;
				if (this.checkBoxGroupHeaderBehaviorMouseFocusable.Checked)
					currentBehavior |= BetterListViewGroupHeaderBehavior.MouseFocusable;
				if (this.checkBoxGroupHeaderBehaviorMouseSelectable.Checked)
					currentBehavior |= BetterListViewGroupHeaderBehavior.MouseSelectable;
				if (this.checkBoxGroupHeaderBehaviorDisplayHighlight.Checked)
					currentBehavior |= BetterListViewGroupHeaderBehavior.DisplayHighlight;
				return currentBehavior;
			}
			set
			{
				// The selectable-and-focusable mask is tested before the plain focusable one, so a
				// value that matches both masks picks that radio.
				if ((value & BetterListViewGroupHeaderBehavior.KeyboardSelectableFocusable) == BetterListViewGroupHeaderBehavior.KeyboardSelectableFocusable)
					this.radioButtonGroupHeaderBehaviorKeyboardSelectableFocusable.Checked = true;
				else if ((value & BetterListViewGroupHeaderBehavior.KeyboardFocusable) == BetterListViewGroupHeaderBehavior.KeyboardFocusable)
					this.radioButtonGroupHeaderBehaviorKeyboardFocusable.Checked = true;
				else this.radioButtonGroupHeaderBehaviorKeyboardInactive.Checked = true;
				// Each mouse and highlight box is set to true or false on every call, so bits
				// missing from the value clear earlier checks.
				this.checkBoxGroupHeaderBehaviorMouseFocusable.Checked = (value & BetterListViewGroupHeaderBehavior.MouseFocusable) == BetterListViewGroupHeaderBehavior.MouseFocusable;
				this.checkBoxGroupHeaderBehaviorMouseSelectable.Checked = (value & BetterListViewGroupHeaderBehavior.MouseSelectable) == BetterListViewGroupHeaderBehavior.MouseSelectable;
				this.checkBoxGroupHeaderBehaviorDisplayHighlight.Checked = (value & BetterListViewGroupHeaderBehavior.DisplayHighlight) == BetterListViewGroupHeaderBehavior.DisplayHighlight;
			}
		}

		public GroupsOptionsControl()
		{
			InitializeComponent();
		}

		public GroupsOptionsControl(BetterListView listView)
		{
			this.listView = listView;

			// The designer controls must exist before the flag is raised and before the combo is
			// filled.
			InitializeComponent();
			this.isUpdating = true;

			this.comboBoxView.BeginUpdate();
			// The combo is filled before CurrentView is set, because assigning SelectedIndex needs
			// items at that index.
			foreach (String item in Enum.GetNames(typeof(BetterListViewView)))
				this.comboBoxView.Items.Add(item);
			this.comboBoxView.EndUpdate();

			this.CurrentShowGroups = DefaultShowGroups;
			this.CurrentShowEmptyGroups = DefaultShowEmptyGroups;
			this.CurrentShowExpandButtons = DefaultShowExpandButtons;
			this.CurrentShowDefaultGroupHeader = DefaultShowDefaultGroupHeader;
			this.CurrentGroupLayout = DefaultGroupLayout;
			this.CurrentView = DefaultView;
			this.CurrentGroupHeaderBehavior = DefaultGroupHeaderBehavior;

			this.isUpdating = false;
			// With the flag cleared, one call pushes every default to the list view and sets the
			// initial enabled states.
			this.UpdateView();
		}

		private void CheckBoxShowGroupsOnCheckedChanged(Object sender, EventArgs eventArgs)
		{
			if (this.isUpdating) return;

			UpdateView();
		}

		private void CheckBoxShowEmptyGroupsOnCheckedChanged(Object sender, EventArgs eventArgs)
		{
			if (this.isUpdating) return;

			UpdateView();
		}

		private void CheckBoxShowExpandButtonsOnCheckedChanged(Object sender, EventArgs eventArgs)
		{
			if (this.isUpdating) return;

			UpdateView();
		}

		private void CheckBoxShowDefaultGroupHeaderCheckedChanged(Object sender, EventArgs eventArgs)
		{
			if (this.isUpdating) return;

			UpdateView();
		}

		/// <summary>
		/// Radio buttons react to Click rather than CheckedChanged, so setting Checked in code does
		/// not reach this handler.
		/// </summary>
		private void RadioButtonGroupLayoutVerticalOnClick(Object sender, EventArgs eventArgs)
		{
			if (this.isUpdating) return;

			UpdateView();
		}

		private void RadioButtonGroupLayoutHorizontalOnClick(Object sender, EventArgs eventArgs)
		{
			if (this.isUpdating) return;

			UpdateView();
		}

		private void RadioButtonGroupLayoutCustomOnClick(Object sender, EventArgs eventArgs)
		{
			if (this.isUpdating) return;

			UpdateView();
		}

		private void ComboBoxViewOnSelectedIndexChanged(Object sender, EventArgs eventArgs)
		{
			if (this.isUpdating) return;

			UpdateView();
		}

		private void RadioButtonGroupHeaderBehaviorKeyboardInactive(Object sender, EventArgs eventArgs)
		{
			if (this.isUpdating) return;

			UpdateView();
		}

		private void RadioButtonGroupHeaderBehaviorKeyboardFocusableClick(Object sender, EventArgs eventArgs)
		{
			if (this.isUpdating) return;

			UpdateView();
		}

		private void RadioButtonGroupHeaderBehaviorKeyboardSelectableFocusableClick(Object sender, EventArgs eventArgs)
		{
			if (this.isUpdating) return;

			UpdateView();
		}

		private void CheckBoxGroupHeaderBehaviorMouseFocusableCheckedChanged(Object sender, EventArgs eventArgs)
		{
			if (this.isUpdating) return;

			UpdateView();
		}

		private void CheckBoxGroupHeaderBehaviorMouseSelectableCheckedChanged(Object sender, EventArgs eventArgs)
		{
			if (this.isUpdating) return;

			UpdateView();
		}

		private void CheckBoxGroupHeaderBehaviorDisplayHighlightCheckedChanged(Object sender, EventArgs eventArgs)
		{
			if (this.isUpdating) return;

			UpdateView();
		}

		private void UpdateView()
		{
			// Setting all properties between BeginUpdate and EndUpdate applies every change to the
			// list view as one batch.
			this.listView.BeginUpdate();
			this.listView.ShowGroups = this.CurrentShowGroups;
			this.listView.ShowEmptyGroups = this.CurrentShowEmptyGroups;
			this.listView.ShowGroupExpandButtons = this.CurrentShowExpandButtons;
			this.listView.ShowDefaultGroupHeader = this.CurrentShowDefaultGroupHeader;
			switch (this.CurrentGroupLayout)
			{
				// Vertical maps to the Details view and Horizontal to List, and only Custom uses
				// the combo's choice; for example, Custom with index 0 applies the enum value 0.
				case GroupLayout.Vertical:
					this.listView.View = BetterListViewView.Details;
					break;
				case GroupLayout.Horizontal:
					this.listView.View = BetterListViewView.List;
					break;
				case GroupLayout.Custom:
					this.listView.View = this.CurrentView;
					break;
				default: throw new ApplicationException(String.Format("Unknown group layout: '{0}'.", this.CurrentGroupLayout));
			}
			this.listView.GroupHeaderBehavior = this.CurrentGroupHeaderBehavior;
			this.listView.EndUpdate();

			// The empty-group and expand-button boxes are enabled only while groups are shown, and
			// the view combo only under Custom layout.
			this.checkBoxShowEmptyGroups.Enabled = this.CurrentShowGroups;
			this.checkBoxShowExpandButtons.Enabled = this.CurrentShowGroups;
			this.comboBoxView.Enabled = this.CurrentGroupLayout == GroupLayout.Custom;
		}
	}
}
