/*
 * Turns a group of radio buttons and a check box into sort settings on the BetterListView passed
 * to the constructor. A user click on any comparer radio button, or a change of the color check
 * box, runs UpdateView. UpdateView reads both selections through the Current… properties and
 * writes the matching comparer and sorted-column color to the list view. The parameterless
 * constructor only builds the child controls and stores no list view.
 */
namespace ComponentOwl.BetterListView.Samples.CSharp {
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    using ComponentOwl.Samples.CSharp;

    [ToolboxItem(false)]
    internal sealed class SortOptionsControl : UserControl {
        // consts

        private const ItemComparerType DefaultItemComparerType = ItemComparerType.Default;
        private const bool DefaultCustomSortedColumnColor = false;

        // fields

        private readonly BetterListView listView;
        private IContainer components;
        private GroupBox groupBox1;
        private RadioButton radioButtonComparerCustom;
        private RadioButton radioButtonComparerNatural;
        private RadioButton radioButtonComparerDefault;
        private GroupBox groupBox2;
        private CheckBox checkBoxCustomSortedColumnColor;

        // properties

        private ItemComparerType CurrentItemComparerType {
            // Falls through to Custom whenever neither Default nor Natural is checked, so a state
            // with no button checked also reads as Custom.
            get {
                if (this.radioButtonComparerDefault.Checked) {
                    return ItemComparerType.Default;
                }
                if (this.radioButtonComparerNatural.Checked) {
                    return ItemComparerType.Natural;
                }
                return ItemComparerType.Custom;
            }
            set {
                switch (value) {
                    case ItemComparerType.Default:
                        this.radioButtonComparerDefault.Checked = true;
                        return;
                    case ItemComparerType.Natural:
                        this.radioButtonComparerNatural.Checked = true;
                        return;
                    case ItemComparerType.Custom:
                        this.radioButtonComparerCustom.Checked = true;
                        return;
                    // Only the three named values are accepted; any other value, such as an
                    // integer cast to the enum, throws ApplicationException.
                    default:
                        throw new ApplicationException(string.Format("Unknown item comparer type: '{0}'.", value));
                }
            }
        }

        private bool CurrentCustomSortedColumnColor {
            get {
                return this.checkBoxCustomSortedColumnColor.Checked;
            }
            set {
                this.checkBoxCustomSortedColumnColor.Checked = value;
            }
        }

        // constructors

        public SortOptionsControl() {
            this.InitializeComponent();
        }

        public SortOptionsControl(BetterListView listView) {
            this.listView = listView;

            this.InitializeComponent();

            // Setting Checked in code does not raise Click, so this selects the Default button
            // without running UpdateView; the list view keeps its current comparer and color until
            // the user acts.
            this.CurrentItemComparerType = DefaultItemComparerType;
        }

        // handlers

        private void RadioButtonComparerOnClick(object sender, EventArgs eventArgs) {
            // All three radio buttons share this handler through Click. Click fires once per user
            // choice, whereas CheckedChanged would fire both for the button losing the check and
            // for the one gaining it.
            this.UpdateView();
        }

        private void CheckBoxCustomSortedColumnColorOnCheckedChanged(object sender, EventArgs eventArgs) {
            this.UpdateView();
        }

        // methods

        private void UpdateView() {
            BetterListViewItemComparer ilvItemComparer;
            // A new comparer instance is built on every call, and Default maps to null rather than
            // to a comparer object.
            switch (this.CurrentItemComparerType) {
                case ItemComparerType.Default:
                    ilvItemComparer = null;
                    break;
                case ItemComparerType.Natural:
                    ilvItemComparer = new BetterListViewNaturalItemComparer();
                    break;
                case ItemComparerType.Custom:
                    ilvItemComparer = new CheckBoxItemComparer();
                    break;
                default:
                    throw new ApplicationException(string.Format("Unknown item comparer type: '{0}'.", this.CurrentItemComparerType));
            }

            this.listView.ItemComparer = ilvItemComparer;

            // When checked, alpha 48 of 255 gives a translucent blue; otherwise Color.Empty is
            // assigned.
            this.listView.ColorSortedColumn = this.CurrentCustomSortedColumnColor ? Color.FromArgb(48, Color.Blue) : Color.Empty;
        }

        // overrides

        protected override void Dispose(bool disposing) {
            // components is disposed only on an explicit Dispose (disposing true) and only when it
            // holds a container.
            if (disposing && (this.components != null)) {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        // initialization

        private void InitializeComponent() {
            this.groupBox1 = new GroupBox();
            this.radioButtonComparerCustom = new RadioButton();
            this.radioButtonComparerNatural = new RadioButton();
            this.radioButtonComparerDefault = new RadioButton();
            this.groupBox2 = new GroupBox();
            this.checkBoxCustomSortedColumnColor = new CheckBox();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            this.groupBox1.Controls.Add(this.radioButtonComparerCustom);
            this.groupBox1.Controls.Add(this.radioButtonComparerNatural);
            this.groupBox1.Controls.Add(this.radioButtonComparerDefault);
            this.groupBox1.Location = new Point(0, 0);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new Size(256, 120);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Item comparer";
            this.radioButtonComparerCustom.FlatStyle = FlatStyle.System;
            this.radioButtonComparerCustom.Location = new Point(16, 80);
            this.radioButtonComparerCustom.Name = "radioButtonComparerCustom";
            this.radioButtonComparerCustom.Size = new Size(224, 24);
            this.radioButtonComparerCustom.TabIndex = 2;
            this.radioButtonComparerCustom.TabStop = true;
            this.radioButtonComparerCustom.Text = "Custom (check box comparison)";
            this.radioButtonComparerCustom.UseVisualStyleBackColor = true;
            this.radioButtonComparerCustom.Click += this.RadioButtonComparerOnClick;
            this.radioButtonComparerNatural.FlatStyle = FlatStyle.System;
            this.radioButtonComparerNatural.Location = new Point(16, 56);
            this.radioButtonComparerNatural.Name = "radioButtonComparerNatural";
            this.radioButtonComparerNatural.Size = new Size(224, 24);
            this.radioButtonComparerNatural.TabIndex = 1;
            this.radioButtonComparerNatural.TabStop = true;
            this.radioButtonComparerNatural.Text = "Natural (Alphanumeric)";
            this.radioButtonComparerNatural.UseVisualStyleBackColor = true;
            this.radioButtonComparerNatural.Click += this.RadioButtonComparerOnClick;
            this.radioButtonComparerDefault.FlatStyle = FlatStyle.System;
            this.radioButtonComparerDefault.Location = new Point(16, 32);
            this.radioButtonComparerDefault.Name = "radioButtonComparerDefault";
            this.radioButtonComparerDefault.Size = new Size(224, 24);
            this.radioButtonComparerDefault.TabIndex = 0;
            this.radioButtonComparerDefault.TabStop = true;
            this.radioButtonComparerDefault.Text = "Default";
            this.radioButtonComparerDefault.UseVisualStyleBackColor = true;
            this.radioButtonComparerDefault.Click += this.RadioButtonComparerOnClick;
            this.groupBox2.Controls.Add(this.checkBoxCustomSortedColumnColor);
            this.groupBox2.Location = new Point(0, 136);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new Size(256, 72);
            this.groupBox2.TabIndex = 1;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Display";
            this.checkBoxCustomSortedColumnColor.FlatStyle = FlatStyle.System;
            this.checkBoxCustomSortedColumnColor.Location = new Point(16, 32);
            this.checkBoxCustomSortedColumnColor.Name = "checkBoxCustomSortedColumnColor";
            this.checkBoxCustomSortedColumnColor.Size = new Size(232, 24);
            this.checkBoxCustomSortedColumnColor.TabIndex = 0;
            this.checkBoxCustomSortedColumnColor.Text = "Custom sorted column color";
            this.checkBoxCustomSortedColumnColor.UseVisualStyleBackColor = true;
            this.checkBoxCustomSortedColumnColor.CheckedChanged += this.CheckBoxCustomSortedColumnColorOnCheckedChanged;
            this.AutoScaleDimensions = new SizeF(96.0f, 96.0f);
            this.AutoScaleMode = AutoScaleMode.Dpi;
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.Name = "SortOptionsControl";
            this.Size = new Size(256, 208);
            this.groupBox1.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
