/*
 * Lets the user set how many text lines the column headers and items of a BetterListView may show,
 * and how overflowing text is trimmed. The constructor that takes a list view fills the editors
 * with defaults while isUpdating keeps the change handlers idle, then applies all settings once
 * through UpdateView. After that, each change in a spin box or the combo box calls UpdateView,
 * which rewrites the settings on the list view between BeginUpdate and EndUpdate.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp {
	[ToolboxItem(false)]
	internal sealed class MultiLineItemsOptionsControl : UserControl {
		/// <summary>
		/// Upper bound of both spin boxes, matching the "(1-20)" label texts.
		/// </summary>
		public const int MaximumTextLines = 20;
		private const int DefaultMaximumLinesColumn = 3;
		private const int DefaultMaximumLinesItem = 11;
		private const TextTrimming DefaultTextTrimming = TextTrimming.EllipsisWord;

		private readonly BetterListView listView;
		private readonly bool isUpdating;
		private IContainer components;
		private Label label2;
		private Label label3;
		private ComboBox comboBoxTextTrimming;
		private NumericUpDown numericUpDownMaximumLinesColumn;
		private NumericUpDown numericUpDownMaximumLinesItem;
		private Label label1;

		/// <summary>
		/// Builds only the child controls; no list view is attached and no defaults are applied.
		/// </summary>
		public MultiLineItemsOptionsControl() {
			this.InitializeComponent();
		}

		public MultiLineItemsOptionsControl(BetterListView listView) {
			this.listView = listView;

			this.InitializeComponent();

			this.isUpdating = true;

			// The range must be set before the default values below, because a NumericUpDown
			// throws when given a value outside Minimum..Maximum.
			this.numericUpDownMaximumLinesColumn.Minimum = 1;
			this.numericUpDownMaximumLinesColumn.Maximum = MaximumTextLines;

			this.numericUpDownMaximumLinesItem.Minimum = 1;
			this.numericUpDownMaximumLinesItem.Maximum = MaximumTextLines;

			this.comboBoxTextTrimming.BeginUpdate();
			// Enum.GetNames orders names by underlying value, so an index equals its enum value
			// when values run 0, 1, 2 and so on, as CurrentTextTrimming assumes.
			foreach(String enumText in Enum.GetNames(typeof(TextTrimming))) {
				this.comboBoxTextTrimming.Items.Add(enumText);
			}
			this.comboBoxTextTrimming.EndUpdate();

			// These setters raise the change events, but the handlers return early while
			// isUpdating is true, so UpdateView runs once at the end.
			this.CurrentMaximumLinesColumn = DefaultMaximumLinesColumn;
			this.CurrentMaximumLinesItem = DefaultMaximumLinesItem;
			this.CurrentTextTrimming = DefaultTextTrimming;

			this.isUpdating = false;

			this.UpdateView();
		}

		private int CurrentMaximumLinesColumn {
			get { return (int)this.numericUpDownMaximumLinesColumn.Value; }
			set { this.numericUpDownMaximumLinesColumn.Value = value; }
		}

		private int CurrentMaximumLinesItem {
			get { return (int)this.numericUpDownMaximumLinesItem.Value; }
			set { this.numericUpDownMaximumLinesItem.Value = value; }
		}

		private TextTrimming CurrentTextTrimming {
			get { return (TextTrimming)this.comboBoxTextTrimming.SelectedIndex; }
			set { this.comboBoxTextTrimming.SelectedIndex = (int)value; }
		}

		private void NumericUpDownMaximumLinesOnValueChanged(object sender, EventArgs eventArgs) {
			if(this.isUpdating) {
				return;
			}

			this.UpdateView();
		}

		private void ComboBoxTextTrimmingOnSelectedIndexChanged(object sender, EventArgs eventArgs) {
			if(this.isUpdating) {
				return;
			}

			this.UpdateView();
		}

		private void UpdateView() {
			this.listView.BeginUpdate();

			this.listView.LayoutColumns.MaximumTextLines = this.CurrentMaximumLinesColumn;

			// Only items in the first group get the item line limit.
			foreach(BetterListViewItem item in this.listView.Groups[0]) {
				item.MaximumTextLines = this.CurrentMaximumLinesItem;
			}

			this.listView.Columns[0].TextTrimming = this.CurrentTextTrimming;
			foreach(BetterListViewColumnHeader column in this.listView.Columns) {
				column.TextTrimming = this.CurrentTextTrimming;
			}

			foreach(BetterListViewItem item in this.listView.Items) {
				foreach(BetterListViewSubItem subItem in item.SubItems) {
					subItem.TextTrimming = this.CurrentTextTrimming;
				}
			}

			this.listView.EndUpdate();
		}

		protected override void Dispose(bool disposing) {
			if(disposing && (this.components != null)) {
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent() {
			this.label2 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.comboBoxTextTrimming = new System.Windows.Forms.ComboBox();
			this.numericUpDownMaximumLinesColumn = new System.Windows.Forms.NumericUpDown();
			this.numericUpDownMaximumLinesItem = new System.Windows.Forms.NumericUpDown();
			this.label1 = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownMaximumLinesColumn)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownMaximumLinesItem)).BeginInit();
			this.SuspendLayout();
			// 
			// label2
			// 
			this.label2.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.label2.Location = new System.Drawing.Point(0, 0);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(160, 23);
			this.label2.TabIndex = 0;
			this.label2.Text = "Column lines (1-20):";
			// 
			// label3
			// 
			this.label3.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.label3.Location = new System.Drawing.Point(0, 112);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(160, 23);
			this.label3.TabIndex = 2;
			this.label3.Text = "Text trimming method:";
			// 
			// comboBoxTextTrimming
			// 
			this.comboBoxTextTrimming.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxTextTrimming.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.comboBoxTextTrimming.FormattingEnabled = true;
			this.comboBoxTextTrimming.Location = new System.Drawing.Point(0, 136);
			this.comboBoxTextTrimming.Name = "comboBoxTextTrimming";
			this.comboBoxTextTrimming.Size = new System.Drawing.Size(160, 21);
			this.comboBoxTextTrimming.TabIndex = 3;
			this.comboBoxTextTrimming.SelectedIndexChanged += new System.EventHandler(this.ComboBoxTextTrimmingOnSelectedIndexChanged);
			// 
			// numericUpDownMaximumLinesColumn
			// 
			this.numericUpDownMaximumLinesColumn.Location = new System.Drawing.Point(0, 24);
			this.numericUpDownMaximumLinesColumn.Name = "numericUpDownMaximumLinesColumn";
			this.numericUpDownMaximumLinesColumn.Size = new System.Drawing.Size(64, 20);
			this.numericUpDownMaximumLinesColumn.TabIndex = 1;
			this.numericUpDownMaximumLinesColumn.ValueChanged += new System.EventHandler(this.NumericUpDownMaximumLinesOnValueChanged);
			// 
			// numericUpDownMaximumLinesItem
			// 
			this.numericUpDownMaximumLinesItem.Location = new System.Drawing.Point(0, 80);
			this.numericUpDownMaximumLinesItem.Name = "numericUpDownMaximumLinesItem";
			this.numericUpDownMaximumLinesItem.Size = new System.Drawing.Size(64, 20);
			this.numericUpDownMaximumLinesItem.TabIndex = 5;
			this.numericUpDownMaximumLinesItem.ValueChanged += new System.EventHandler(this.NumericUpDownMaximumLinesOnValueChanged);
			// 
			// label1
			// 
			this.label1.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.label1.Location = new System.Drawing.Point(0, 56);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(160, 23);
			this.label1.TabIndex = 4;
			this.label1.Text = "Item lines (1-20):";
			// 
			// MultiLineItemsOptionsControl
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.Controls.Add(this.numericUpDownMaximumLinesItem);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.numericUpDownMaximumLinesColumn);
			this.Controls.Add(this.comboBoxTextTrimming);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.label2);
			this.Name = "MultiLineItemsOptionsControl";
			this.Size = new System.Drawing.Size(160, 168);
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownMaximumLinesColumn)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numericUpDownMaximumLinesItem)).EndInit();
			this.ResumeLayout(false);

		}
	}
}
