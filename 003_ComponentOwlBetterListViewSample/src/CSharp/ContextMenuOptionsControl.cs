/*
 * A small options panel that shows a BetterListView's context menu placement as four radio buttons
 * in a group box. The list-view constructor copies the list view's current placement into the
 * buttons while isUpdating is set. After that, each radio button's Click handler reads the checked
 * button back through CurrentPlacement and writes it to the list view.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
	[ToolboxItem(false)]
	internal sealed class ContextMenuOptionsControl : UserControl
	{
		private readonly BetterListView listView;
		private readonly bool isUpdating;

		private IContainer components;
		private GroupBox groupBox1;
		private RadioButton radioButtonPlacementTopLeft;
		private RadioButton radioButtonPlacementMouse;
		private RadioButton radioButtonPlacementExplorer;
		private RadioButton radioButtonPlacementDefault;
		private ToolTip toolTip1;

		public BetterListViewContextMenuPlacement CurrentPlacement
		{
			get
			{
				// Buttons are tested in this order, and if none is checked the property falls back
				// to Default.
				if (radioButtonPlacementExplorer.Checked) return BetterListViewContextMenuPlacement.WindowsExplorer;
				if (radioButtonPlacementMouse.Checked) return BetterListViewContextMenuPlacement.Mouse;
				if (radioButtonPlacementTopLeft.Checked) return BetterListViewContextMenuPlacement.TopLeft;
				return BetterListViewContextMenuPlacement.Default;
			}
			set
			{
				// A value outside the four handled cases leaves the current check unchanged.
				switch (value)
				{
					case BetterListViewContextMenuPlacement.Default: radioButtonPlacementDefault.Checked = true; break;
					case BetterListViewContextMenuPlacement.WindowsExplorer: radioButtonPlacementExplorer.Checked = true; break;
					case BetterListViewContextMenuPlacement.Mouse: radioButtonPlacementMouse.Checked = true; break;
					case BetterListViewContextMenuPlacement.TopLeft: radioButtonPlacementTopLeft.Checked = true; break;
				}
			}
		}

		public ContextMenuOptionsControl()
		{
			InitializeComponent();
		}

		public ContextMenuOptionsControl(BetterListView listView)
		{
			this.listView = listView;

			InitializeComponent();

			// The flag keeps RadioButtonPlacementClick from writing the placement back while the
			// buttons are being synchronised.
			isUpdating = true;
			this.CurrentPlacement = listView.ContextMenuStripPlacement;
			isUpdating = false;
		}

		private void RadioButtonPlacementClick(object sender, EventArgs e)
		{
			if (isUpdating) return;

			listView.ContextMenuStripPlacement = this.CurrentPlacement;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}

			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.components = new Container();
			this.groupBox1 = new GroupBox();
			this.radioButtonPlacementTopLeft = new RadioButton();
			this.radioButtonPlacementMouse = new RadioButton();
			this.radioButtonPlacementExplorer = new RadioButton();
			this.radioButtonPlacementDefault = new RadioButton();
			this.toolTip1 = new ToolTip(this.components);
			this.groupBox1.SuspendLayout();
			this.SuspendLayout();
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.radioButtonPlacementTopLeft);
			this.groupBox1.Controls.Add(this.radioButtonPlacementMouse);
			this.groupBox1.Controls.Add(this.radioButtonPlacementExplorer);
			this.groupBox1.Controls.Add(this.radioButtonPlacementDefault);
			this.groupBox1.Location = new Point(0, 0);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new Size(224, 128);
			this.groupBox1.TabIndex = 0;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Keyboard context menu placement";
			// 
			// radioButtonPlacementTopLeft
			// 
			this.radioButtonPlacementTopLeft.Location = new Point(16, 96);
			this.radioButtonPlacementTopLeft.Name = "radioButtonPlacementTopLeft";
			this.radioButtonPlacementTopLeft.Size = new Size(200, 24);
			this.radioButtonPlacementTopLeft.TabIndex = 3;
			this.radioButtonPlacementTopLeft.TabStop = true;
			this.radioButtonPlacementTopLeft.Text = "Top left";
			this.toolTip1.SetToolTip(this.radioButtonPlacementTopLeft, "Always display context menu at the top-left part of the content area.");
			this.radioButtonPlacementTopLeft.UseVisualStyleBackColor = true;
			this.radioButtonPlacementTopLeft.Click += new EventHandler(this.RadioButtonPlacementClick);
			// 
			// radioButtonPlacementMouse
			// 
			this.radioButtonPlacementMouse.Location = new Point(16, 72);
			this.radioButtonPlacementMouse.Name = "radioButtonPlacementMouse";
			this.radioButtonPlacementMouse.Size = new Size(200, 24);
			this.radioButtonPlacementMouse.TabIndex = 2;
			this.radioButtonPlacementMouse.TabStop = true;
			this.radioButtonPlacementMouse.Text = "Mouse";
			this.toolTip1.SetToolTip(this.radioButtonPlacementMouse, "Always display context menu at mouse cursor location.");
			this.radioButtonPlacementMouse.UseVisualStyleBackColor = true;
			this.radioButtonPlacementMouse.Click += new EventHandler(this.RadioButtonPlacementClick);
			// 
			// radioButtonPlacementExplorer
			// 
			this.radioButtonPlacementExplorer.Location = new Point(16, 48);
			this.radioButtonPlacementExplorer.Name = "radioButtonPlacementExplorer";
			this.radioButtonPlacementExplorer.Size = new Size(200, 24);
			this.radioButtonPlacementExplorer.TabIndex = 1;
			this.radioButtonPlacementExplorer.TabStop = true;
			this.radioButtonPlacementExplorer.Text = "Windows Explorer-like";
			this.toolTip1.SetToolTip(this.radioButtonPlacementExplorer, "Windows Explorer-like context menu placement.");
			this.radioButtonPlacementExplorer.UseVisualStyleBackColor = true;
			this.radioButtonPlacementExplorer.Click += new EventHandler(this.RadioButtonPlacementClick);
			// 
			// radioButtonPlacementDefault
			// 
			this.radioButtonPlacementDefault.Location = new Point(16, 24);
			this.radioButtonPlacementDefault.Name = "radioButtonPlacementDefault";
			this.radioButtonPlacementDefault.Size = new Size(200, 24);
			this.radioButtonPlacementDefault.TabIndex = 0;
			this.radioButtonPlacementDefault.TabStop = true;
			this.radioButtonPlacementDefault.Text = "Default";
			this.toolTip1.SetToolTip(this.radioButtonPlacementDefault, "Control's default context menu placement");
			this.radioButtonPlacementDefault.UseVisualStyleBackColor = true;
			this.radioButtonPlacementDefault.Click += new EventHandler(this.RadioButtonPlacementClick);
			// 
			// ContextMenuOptionsControl
			// 
			this.AutoScaleDimensions = new SizeF(96F, 96F);
			this.AutoScaleMode = AutoScaleMode.Dpi;
			this.Controls.Add(this.groupBox1);
			this.Name = "ContextMenuOptionsControl";
			this.Size = new Size(224, 128);
			this.groupBox1.ResumeLayout(false);
			this.ResumeLayout(false);
		}
	}
}
