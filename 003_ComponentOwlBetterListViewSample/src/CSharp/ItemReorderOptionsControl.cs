/*
 * Lets a user choose a BetterListView's item reorder flags with five check boxes and its
 * auto-expand delay with a numeric box. CurrentItemReorderOptions maps each box to one flag,
 * combining them on read and splitting a value on write. Every change event pushes both values to
 * the list view through UpdateView. During construction the isUpdating flag makes those events
 * return early, so the defaults reach the list view in one final UpdateView call.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
    [ToolboxItem(false)]
    internal sealed class ItemReorderOptionsControl : UserControl
    {
        private const BetterListViewItemReorderOptions DefaultItemReorderOptions = BetterListViewItemReorderOptions.None;
        private const int DefaultAutoExpandDelay = 1000;

        private readonly BetterListView listView;
        /// <summary>
        /// Because the field is readonly, it can only be set inside the constructor. After
        /// construction it stays false, so every change reaches UpdateView.
        /// </summary>
        private readonly bool isUpdating;
        private IContainer components;
        private CheckBox checkBoxAllowCreateChild;
        private CheckBox checkBoxKeepGroups;
        private CheckBox checkBoxSameParentOnly;
        private CheckBox checkBoxKeepItemHierarchy;
        private CheckBox checkBoxAutoCollapse;
        private GroupBox groupBox1;
        private GroupBox groupBox2;
        private NumericUpDown numericUpDownAutoExpandDelay;
        private Label label1;

        private BetterListViewItemReorderOptions CurrentItemReorderOptions
        {
            // Starts from None and ORs in one flag per checked box. For example, with only Keep
            // item groups and Auto collapse checked, the result is KeepItemGroups | AutoCollapse.
            get
            {
                BetterListViewItemReorderOptions itemReorderOptions =
                    BetterListViewItemReorderOptions.None;
                if (checkBoxAllowCreateChild.Checked)
                    itemReorderOptions |= BetterListViewItemReorderOptions.AllowAddChild;
                if (checkBoxKeepGroups.Checked)
                    itemReorderOptions |= BetterListViewItemReorderOptions.KeepItemGroups;
                if (checkBoxKeepItemHierarchy.Checked)
                    itemReorderOptions |= BetterListViewItemReorderOptions.KeepItemHierarchy;
                if (checkBoxSameParentOnly.Checked)
                    itemReorderOptions |= BetterListViewItemReorderOptions.MoveOnlyWithSameParent;
                if (checkBoxAutoCollapse.Checked)
                    itemReorderOptions |= BetterListViewItemReorderOptions.AutoCollapse;
                return itemReorderOptions;
            }
            set
            {
                // A box is checked only when every bit of its flag is present in value, so
                // assigning None, the default, clears all five.
                checkBoxAllowCreateChild.Checked =
                    (value & BetterListViewItemReorderOptions.AllowAddChild) == BetterListViewItemReorderOptions.AllowAddChild;
                checkBoxKeepGroups.Checked =
                    (value & BetterListViewItemReorderOptions.KeepItemGroups) == BetterListViewItemReorderOptions.KeepItemGroups;
                checkBoxKeepItemHierarchy.Checked =
                    (value & BetterListViewItemReorderOptions.KeepItemHierarchy) == BetterListViewItemReorderOptions.KeepItemHierarchy;
                checkBoxSameParentOnly.Checked =
                    (value & BetterListViewItemReorderOptions.MoveOnlyWithSameParent) == BetterListViewItemReorderOptions.MoveOnlyWithSameParent;
                checkBoxAutoCollapse.Checked =
                    (value & BetterListViewItemReorderOptions.AutoCollapse) == BetterListViewItemReorderOptions.AutoCollapse;
            }
        }

        private int CurrentAutoExpandDelay
        {
            // The numeric box's range here is 0 to 5000. The setter throws
            // ArgumentOutOfRangeException for a value outside that range.
            get { return (int)numericUpDownAutoExpandDelay.Value; }
            set { numericUpDownAutoExpandDelay.Value = value; }
        }

        public ItemReorderOptionsControl()
        {
            InitializeComponent();
        }

        public ItemReorderOptionsControl(BetterListView listView)
        {
            this.listView = listView;
            InitializeComponent();
            // Raising isUpdating first makes the handlers return early while the defaults are
            // written. The list view is then updated once below instead of once per control.
            isUpdating = true;
            CurrentItemReorderOptions = DefaultItemReorderOptions;
            CurrentAutoExpandDelay = DefaultAutoExpandDelay;
            isUpdating = false;
            UpdateView();
        }

        private void CheckBoxOnCheckedChanged(object sender, EventArgs eventArgs)
        {
            if (isUpdating)
                return;
            UpdateView();
        }

        private void NumericUpDownAutoExpandDelayOnValueChanged(object sender, EventArgs eventArgs)
        {
            if (isUpdating)
                return;
            UpdateView();
        }

        private void UpdateView()
        {
            // Writes the combined flags and the delay together, so any single change re-sends both
            // values.
            listView.ItemReorderOptions = CurrentItemReorderOptions;
            listView.AutoExpandDelay = CurrentAutoExpandDelay;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            checkBoxAllowCreateChild = new System.Windows.Forms.CheckBox();
            checkBoxKeepGroups = new System.Windows.Forms.CheckBox();
            checkBoxSameParentOnly = new System.Windows.Forms.CheckBox();
            checkBoxKeepItemHierarchy = new System.Windows.Forms.CheckBox();
            checkBoxAutoCollapse = new System.Windows.Forms.CheckBox();
            groupBox1 = new System.Windows.Forms.GroupBox();
            groupBox2 = new System.Windows.Forms.GroupBox();
            numericUpDownAutoExpandDelay = new System.Windows.Forms.NumericUpDown();
            label1 = new System.Windows.Forms.Label();
            groupBox1.SuspendLayout();
            groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownAutoExpandDelay)).BeginInit();
            this.SuspendLayout();
            checkBoxAllowCreateChild.FlatStyle = FlatStyle.System;
            checkBoxAllowCreateChild.Location = new System.Drawing.Point(16, 24);
            checkBoxAllowCreateChild.Name = "checkBoxAllowCreateChild";
            checkBoxAllowCreateChild.Size = new System.Drawing.Size(176, 24);
            checkBoxAllowCreateChild.TabIndex = 0;
            checkBoxAllowCreateChild.Text = "Allow create child items";
            checkBoxAllowCreateChild.UseVisualStyleBackColor = true;
            checkBoxAllowCreateChild.CheckedChanged += CheckBoxOnCheckedChanged;
            checkBoxKeepGroups.FlatStyle = FlatStyle.System;
            checkBoxKeepGroups.Location = new System.Drawing.Point(16, 48);
            checkBoxKeepGroups.Name = "checkBoxKeepGroups";
            checkBoxKeepGroups.Size = new System.Drawing.Size(176, 24);
            checkBoxKeepGroups.TabIndex = 1;
            checkBoxKeepGroups.Text = "Keep item groups";
            checkBoxKeepGroups.UseVisualStyleBackColor = true;
            checkBoxKeepGroups.CheckedChanged += CheckBoxOnCheckedChanged;
            checkBoxSameParentOnly.FlatStyle = FlatStyle.System;
            checkBoxSameParentOnly.Location = new System.Drawing.Point(16, 96);
            checkBoxSameParentOnly.Name = "checkBoxSameParentOnly";
            checkBoxSameParentOnly.Size = new System.Drawing.Size(176, 24);
            checkBoxSameParentOnly.TabIndex = 3;
            checkBoxSameParentOnly.Text = "Same parent only";
            checkBoxSameParentOnly.UseVisualStyleBackColor = true;
            checkBoxSameParentOnly.CheckedChanged += CheckBoxOnCheckedChanged;
            checkBoxKeepItemHierarchy.FlatStyle = FlatStyle.System;
            checkBoxKeepItemHierarchy.Location = new System.Drawing.Point(16, 72);
            checkBoxKeepItemHierarchy.Name = "checkBoxKeepItemHierarchy";
            checkBoxKeepItemHierarchy.Size = new System.Drawing.Size(176, 24);
            checkBoxKeepItemHierarchy.TabIndex = 2;
            checkBoxKeepItemHierarchy.Text = "Keep item hierarchy";
            checkBoxKeepItemHierarchy.UseVisualStyleBackColor = true;
            checkBoxKeepItemHierarchy.CheckedChanged += CheckBoxOnCheckedChanged;
            checkBoxAutoCollapse.FlatStyle = FlatStyle.System;
            checkBoxAutoCollapse.Location = new System.Drawing.Point(16, 120);
            checkBoxAutoCollapse.Name = "checkBoxAutoCollapse";
            checkBoxAutoCollapse.Size = new System.Drawing.Size(176, 24);
            checkBoxAutoCollapse.TabIndex = 4;
            checkBoxAutoCollapse.Text = "Auto collapse";
            checkBoxAutoCollapse.UseVisualStyleBackColor = true;
            checkBoxAutoCollapse.CheckedChanged += CheckBoxOnCheckedChanged;
            groupBox1.Controls.Add(checkBoxAllowCreateChild);
            groupBox1.Controls.Add(checkBoxAutoCollapse);
            groupBox1.Controls.Add(checkBoxKeepGroups);
            groupBox1.Controls.Add(checkBoxSameParentOnly);
            groupBox1.Controls.Add(checkBoxKeepItemHierarchy);
            groupBox1.FlatStyle = FlatStyle.System;
            groupBox1.Location = new System.Drawing.Point(0, 0);
            groupBox1.Name = "groupBox1";
            groupBox1.Size = new System.Drawing.Size(200, 152);
            groupBox1.TabIndex = 0;
            groupBox1.TabStop = false;
            groupBox1.Text = "Item reorder options";
            groupBox2.Controls.Add(numericUpDownAutoExpandDelay);
            groupBox2.Controls.Add(label1);
            groupBox2.FlatStyle = FlatStyle.System;
            groupBox2.Location = new System.Drawing.Point(0, 168);
            groupBox2.Name = "groupBox2";
            groupBox2.Size = new System.Drawing.Size(200, 96);
            groupBox2.TabIndex = 1;
            groupBox2.TabStop = false;
            groupBox2.Text = "Auto expand options";
            numericUpDownAutoExpandDelay.Location = new System.Drawing.Point(16, 56);
            numericUpDownAutoExpandDelay.Maximum = new decimal(new int[] { 5000, 0, 0, 0 });
            numericUpDownAutoExpandDelay.Name = "numericUpDownAutoExpandDelay";
            numericUpDownAutoExpandDelay.Size = new System.Drawing.Size(80, 20);
            numericUpDownAutoExpandDelay.TabIndex = 1;
            numericUpDownAutoExpandDelay.ValueChanged += NumericUpDownAutoExpandDelayOnValueChanged;
            label1.FlatStyle = FlatStyle.System;
            label1.Location = new System.Drawing.Point(16, 32);
            label1.Name = "label1";
            label1.Size = new System.Drawing.Size(176, 23);
            label1.TabIndex = 0;
            label1.Text = "Auto expand delay (ms):";
            AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            Controls.Add(groupBox2);
            Controls.Add(groupBox1);
            Name = "ItemReorderOptionsControl";
            Size = new System.Drawing.Size(200, 264);
            groupBox1.ResumeLayout(false);
            groupBox2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownAutoExpandDelay)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
