/*
 * Keeps five check boxes and a list view's drag and drop settings in step. Every check box change
 * runs UpdateView, which rewrites all four list view settings from the state of all the boxes, not
 * just the one that changed. The isUpdating flag mutes that handler while the constructor sets the
 * boxes, so the settings are written once, after all of them are set.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
	/// <summary>
	/// Options panel of the Drag and Drop sample: drives the drag and drop settings of the list view
	/// with customizable settings.
	/// </summary>
	[ToolboxItem(false)]
	internal sealed class DragDropOptionsControl : UserControl
	{
		private readonly BetterListView listView;
		/// <summary>
		/// Item reorder mode the list view had before this panel changed it; restored when item
		/// reordering is turned off.
		/// </summary>
		private readonly BetterListViewItemReorderMode itemReorderModeOff;
		private bool isUpdating;
		private GroupBox groupBoxDragDrop;
		private CheckBox checkBoxAllowDrag;
		private CheckBox checkBoxAllowDrop;
		private GroupBox groupBoxEffects;
		private CheckBox checkBoxEffectCopy;
		private CheckBox checkBoxEffectMove;
		private GroupBox groupBoxReorder;
		private CheckBox checkBoxItemReorder;

		#region Constructors
		/// <summary>
		/// Initializes a new instance of the DragDropOptionsControl class.
		/// </summary>
		/// <param name="listView">List view whose settings this panel drives.</param>
		public DragDropOptionsControl(BetterListView listView)
		{
			this.listView = listView;
			this.itemReorderModeOff = listView.ItemReorderMode;

			InitializeComponent();

			// Start with the settings of the list view with predefined settings (copy and move
			// only); the single UpdateView below applies them.
			this.isUpdating = true;
			this.checkBoxAllowDrag.Checked = true;
			this.checkBoxAllowDrop.Checked = true;
			this.checkBoxEffectCopy.Checked = true;
			this.checkBoxEffectMove.Checked = true;
			this.checkBoxItemReorder.Checked = true;
			this.isUpdating = false;

			UpdateView();
		}
		#endregion

		#region Event Handlers
		private void CheckBoxOnCheckedChanged(object sender, EventArgs eventArgs)
		{
			// The handlers are wired in InitializeComponent, before the constructor checks the
			// boxes. Without this guard, each of those five assignments would run UpdateView with
			// the boxes only partly set.
			if (this.isUpdating) return;
			UpdateView();
		}
		#endregion

		#region Helpers
		private void UpdateView()
		{
			// The effects are built from None: Copy alone gives Copy, both boxes give Copy | Move,
			// and neither gives None.
			var allowedDragEffects = DragDropEffects.None;
			if (this.checkBoxEffectCopy.Checked) allowedDragEffects |= DragDropEffects.Copy;
			if (this.checkBoxEffectMove.Checked) allowedDragEffects |= DragDropEffects.Move;

			this.listView.AllowDrag = this.checkBoxAllowDrag.Checked;
			this.listView.AllowDrop = this.checkBoxAllowDrop.Checked;
			this.listView.AllowedDragEffects = allowedDragEffects;
			// Same reorder mode as the list view with predefined settings.
			this.listView.ItemReorderMode = this.checkBoxItemReorder.Checked ? BetterListViewItemReorderMode.BetweenItems : this.itemReorderModeOff;
		}
		#endregion

		#region Initialization
		private void InitializeComponent()
		{
			this.groupBoxDragDrop = new GroupBox();
			this.checkBoxAllowDrag = new CheckBox();
			this.checkBoxAllowDrop = new CheckBox();
			this.groupBoxEffects = new GroupBox();
			this.checkBoxEffectCopy = new CheckBox();
			this.checkBoxEffectMove = new CheckBox();
			this.groupBoxReorder = new GroupBox();
			this.checkBoxItemReorder = new CheckBox();
			this.groupBoxDragDrop.SuspendLayout();
			this.groupBoxEffects.SuspendLayout();
			this.groupBoxReorder.SuspendLayout();
			this.SuspendLayout();
			// 
			// groupBoxDragDrop
			// 
			this.groupBoxDragDrop.Controls.Add(this.checkBoxAllowDrag);
			this.groupBoxDragDrop.Controls.Add(this.checkBoxAllowDrop);
			this.groupBoxDragDrop.FlatStyle = FlatStyle.System;
			this.groupBoxDragDrop.Location = new Point(0, 0);
			this.groupBoxDragDrop.Name = "groupBoxDragDrop";
			this.groupBoxDragDrop.Size = new Size(200, 88);
			this.groupBoxDragDrop.TabIndex = 0;
			this.groupBoxDragDrop.TabStop = false;
			this.groupBoxDragDrop.Text = "Drag and Drop";
			// 
			// checkBoxAllowDrag
			// 
			this.checkBoxAllowDrag.FlatStyle = FlatStyle.System;
			this.checkBoxAllowDrag.Location = new Point(16, 24);
			this.checkBoxAllowDrag.Name = "checkBoxAllowDrag";
			this.checkBoxAllowDrag.Size = new Size(176, 24);
			this.checkBoxAllowDrag.TabIndex = 0;
			this.checkBoxAllowDrag.Text = "Allow drag";
			this.checkBoxAllowDrag.UseVisualStyleBackColor = true;
			this.checkBoxAllowDrag.CheckedChanged += CheckBoxOnCheckedChanged;
			// 
			// checkBoxAllowDrop
			// 
			this.checkBoxAllowDrop.FlatStyle = FlatStyle.System;
			this.checkBoxAllowDrop.Location = new Point(16, 48);
			this.checkBoxAllowDrop.Name = "checkBoxAllowDrop";
			this.checkBoxAllowDrop.Size = new Size(176, 24);
			this.checkBoxAllowDrop.TabIndex = 1;
			this.checkBoxAllowDrop.Text = "Allow drop";
			this.checkBoxAllowDrop.UseVisualStyleBackColor = true;
			this.checkBoxAllowDrop.CheckedChanged += CheckBoxOnCheckedChanged;
			// 
			// groupBoxEffects
			// 
			this.groupBoxEffects.Controls.Add(this.checkBoxEffectCopy);
			this.groupBoxEffects.Controls.Add(this.checkBoxEffectMove);
			this.groupBoxEffects.FlatStyle = FlatStyle.System;
			this.groupBoxEffects.Location = new Point(0, 104);
			this.groupBoxEffects.Name = "groupBoxEffects";
			this.groupBoxEffects.Size = new Size(200, 88);
			this.groupBoxEffects.TabIndex = 1;
			this.groupBoxEffects.TabStop = false;
			this.groupBoxEffects.Text = "Allowed drag effects";
			// 
			// checkBoxEffectCopy
			// 
			this.checkBoxEffectCopy.FlatStyle = FlatStyle.System;
			this.checkBoxEffectCopy.Location = new Point(16, 24);
			this.checkBoxEffectCopy.Name = "checkBoxEffectCopy";
			this.checkBoxEffectCopy.Size = new Size(176, 24);
			this.checkBoxEffectCopy.TabIndex = 0;
			this.checkBoxEffectCopy.Text = "Copy";
			this.checkBoxEffectCopy.UseVisualStyleBackColor = true;
			this.checkBoxEffectCopy.CheckedChanged += CheckBoxOnCheckedChanged;
			// 
			// checkBoxEffectMove
			// 
			this.checkBoxEffectMove.FlatStyle = FlatStyle.System;
			this.checkBoxEffectMove.Location = new Point(16, 48);
			this.checkBoxEffectMove.Name = "checkBoxEffectMove";
			this.checkBoxEffectMove.Size = new Size(176, 24);
			this.checkBoxEffectMove.TabIndex = 1;
			this.checkBoxEffectMove.Text = "Move";
			this.checkBoxEffectMove.UseVisualStyleBackColor = true;
			this.checkBoxEffectMove.CheckedChanged += CheckBoxOnCheckedChanged;
			// 
			// groupBoxReorder
			// 
			this.groupBoxReorder.Controls.Add(this.checkBoxItemReorder);
			this.groupBoxReorder.FlatStyle = FlatStyle.System;
			this.groupBoxReorder.Location = new Point(0, 208);
			this.groupBoxReorder.Name = "groupBoxReorder";
			this.groupBoxReorder.Size = new Size(200, 64);
			this.groupBoxReorder.TabIndex = 2;
			this.groupBoxReorder.TabStop = false;
			this.groupBoxReorder.Text = "Item reordering";
			// 
			// checkBoxItemReorder
			// 
			this.checkBoxItemReorder.FlatStyle = FlatStyle.System;
			this.checkBoxItemReorder.Location = new Point(16, 24);
			this.checkBoxItemReorder.Name = "checkBoxItemReorder";
			this.checkBoxItemReorder.Size = new Size(176, 24);
			this.checkBoxItemReorder.TabIndex = 0;
			this.checkBoxItemReorder.Text = "Reorder items by dragging";
			this.checkBoxItemReorder.UseVisualStyleBackColor = true;
			this.checkBoxItemReorder.CheckedChanged += CheckBoxOnCheckedChanged;
			// 
			// DragDropOptionsControl
			// 
			this.AutoScaleDimensions = new SizeF(96F, 96F);
			this.AutoScaleMode = AutoScaleMode.Dpi;
			this.Controls.Add(this.groupBoxReorder);
			this.Controls.Add(this.groupBoxEffects);
			this.Controls.Add(this.groupBoxDragDrop);
			this.Name = "DragDropOptionsControl";
			this.Size = new Size(200, 272);
			this.groupBoxDragDrop.ResumeLayout(false);
			this.groupBoxEffects.ResumeLayout(false);
			this.groupBoxReorder.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion
	}
}
