/*
 * Maps two check boxes to the maximum number of text lines for the column headers and for the
 * items of the BetterListView passed to the constructor. A change on either check box runs
 * UpdateView, which writes both limits together. During construction the isUpdating flag mutes
 * those events, so the defaults are applied with a single UpdateView call.
 */
namespace ComponentOwl.BetterListView.Samples.CSharp {
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;

    [ToolboxItem(false)]
    internal sealed class TextOptionsControl : UserControl {
        // consts

        private const bool DefaultMultiLineColumns = true;
        private const bool DefaultMultiLineItems = false;

        // fields

        private readonly BetterListView listView;
        private IContainer components;
        private CheckBox checkBoxMultiLineColumns;
        private CheckBox checkBoxMultiLineItems;
        private readonly bool isUpdating;

        // properties

        private bool CurrentMultiLineColumns {
            get {
                return this.checkBoxMultiLineColumns.Checked;
            }
            set {
                this.checkBoxMultiLineColumns.Checked = value;
            }
        }

        private bool CurrentMultiLineItems {
            get {
                return this.checkBoxMultiLineItems.Checked;
            }
            set {
                this.checkBoxMultiLineItems.Checked = value;
            }
        }

        // constructors

        public TextOptionsControl() {
            this.InitializeComponent();
        }

        public TextOptionsControl(BetterListView listView) {
            this.listView = listView;

            this.InitializeComponent();

            // Setting the columns box to true raises CheckedChanged from its unchecked initial
            // state; the flag makes the handler ignore it, so the view is updated once, below.
            this.isUpdating = true;
            this.CurrentMultiLineColumns = DefaultMultiLineColumns;
            this.CurrentMultiLineItems = DefaultMultiLineItems;
            this.isUpdating = false;

            this.UpdateView();
        }

        // handlers

        private void CheckBoxOnCheckedChanged(object sender, EventArgs eventArgs) {
            if (this.isUpdating) {
                return;
            }

            this.UpdateView();
        }

        // methods

        private void UpdateView() {
            // Both limits are written between BeginUpdate and EndUpdate so they take effect
            // together.
            this.listView.BeginUpdate();

            // When checked, column headers allow up to 4 lines and items up to 2; either box
            // unchecked falls back to a single line.
            this.listView.LayoutColumns.MaximumTextLines = this.CurrentMultiLineColumns ? 4 : 1;
            this.listView.LayoutItemsCurrent.MaximumTextLines = this.CurrentMultiLineItems ? 2 : 1;

            this.listView.EndUpdate();
        }

        // overrides

        protected override void Dispose(bool disposing) {
            if (disposing && (this.components != null)) {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        // initialization

        private void InitializeComponent() {
            this.checkBoxMultiLineColumns = new CheckBox();
            this.checkBoxMultiLineItems = new CheckBox();
            this.SuspendLayout();
            this.checkBoxMultiLineColumns.FlatStyle = FlatStyle.System;
            this.checkBoxMultiLineColumns.Location = new System.Drawing.Point(0, 0);
            this.checkBoxMultiLineColumns.Name = "checkBoxMultiLineColumns";
            this.checkBoxMultiLineColumns.Size = new System.Drawing.Size(256, 24);
            this.checkBoxMultiLineColumns.TabIndex = 0;
            this.checkBoxMultiLineColumns.Text = "Multi-line column header text";
            this.checkBoxMultiLineColumns.UseVisualStyleBackColor = true;
            this.checkBoxMultiLineColumns.CheckedChanged += this.CheckBoxOnCheckedChanged;
            this.checkBoxMultiLineItems.FlatStyle = FlatStyle.System;
            this.checkBoxMultiLineItems.Location = new System.Drawing.Point(0, 24);
            this.checkBoxMultiLineItems.Name = "checkBoxMultiLineItems";
            this.checkBoxMultiLineItems.Size = new System.Drawing.Size(256, 24);
            this.checkBoxMultiLineItems.TabIndex = 1;
            this.checkBoxMultiLineItems.Text = "Multi-line item text";
            this.checkBoxMultiLineItems.UseVisualStyleBackColor = true;
            this.checkBoxMultiLineItems.CheckedChanged += this.CheckBoxOnCheckedChanged;
            this.AutoScaleDimensions = new System.Drawing.SizeF(96.0F, 96.0F);
            this.AutoScaleMode = AutoScaleMode.Dpi;
            this.Controls.Add(this.checkBoxMultiLineItems);
            this.Controls.Add(this.checkBoxMultiLineColumns);
            this.Name = "TextOptionsControl";
            this.Size = new System.Drawing.Size(256, 48);
            this.ResumeLayout(false);
        }
    }
}
