/*
 * Lets a user adjust a BetterListView's item hierarchy display with two check boxes and a track
 * bar. Each control's change event calls UpdateView, which copies the current control values onto
 * the list view, so the list view has to be stored before any control value changes.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
    [ToolboxItem(false)]
    internal sealed class ItemHierarchyOptionsControl : UserControl
    {
        private const bool DefaultShowExpandButtons = true;
        private const bool DefaultCustomIndent = false;
        private const int DefaultIndent = 16;

        private readonly BetterListView listView;
        private IContainer components;
        private CheckBox checkBoxExpandButtons;
        private CheckBox checkBoxCustomIndent;
        private TrackBar trackBarIndent;

        private bool CurrentShowExpandButtons
        {
            get { return checkBoxExpandButtons.Checked; }
            set { checkBoxExpandButtons.Checked = value; }
        }

        private bool CurrentCustomIndent
        {
            get { return checkBoxCustomIndent.Checked; }
            set { checkBoxCustomIndent.Checked = value; }
        }

        private int CurrentIndent
        {
            get { return trackBarIndent.Value; }
            set { trackBarIndent.Value = value; }
        }

        public ItemHierarchyOptionsControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The list view is stored first because setting expand buttons to true and the indent to
        /// 16 raise change events that call UpdateView. The closing UpdateView also applies the
        /// custom-indent default, since false is that box's initial state and raises no event.
        /// </summary>
        public ItemHierarchyOptionsControl(BetterListView listView)
        {
            this.listView = listView;
            InitializeComponent();
            CurrentShowExpandButtons = DefaultShowExpandButtons;
            CurrentCustomIndent = DefaultCustomIndent;
            CurrentIndent = DefaultIndent;
            UpdateView();
        }

        private void CheckBoxExpandButtonsOnCheckedChanged(object sender, EventArgs eventArgs)
        {
            UpdateView();
        }

        private void CheckBoxCustomOnCheckedChanged(object sender, EventArgs eventArgs)
        {
            UpdateView();
        }

        private void TrackBarIndentOnValueChanged(object sender, EventArgs eventArgs)
        {
            UpdateView();
        }

        private void UpdateView()
        {
            listView.ShowItemExpandButtons = CurrentShowExpandButtons;
            // The track bar value is sent only while custom indent is checked, otherwise -1:
            // unchecked gives -1, checked at 16 gives 16. The disabled track bar then cannot
            // change while its value is ignored.
            listView.Indent = CurrentCustomIndent ? CurrentIndent : -1;

            trackBarIndent.Enabled = CurrentCustomIndent;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            checkBoxExpandButtons = new System.Windows.Forms.CheckBox();
            checkBoxCustomIndent = new System.Windows.Forms.CheckBox();
            trackBarIndent = new System.Windows.Forms.TrackBar();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarIndent)).BeginInit();
            this.SuspendLayout();
            checkBoxExpandButtons.FlatStyle = FlatStyle.System;
            checkBoxExpandButtons.Location = new System.Drawing.Point(0, 0);
            checkBoxExpandButtons.Name = "checkBoxExpandButtons";
            checkBoxExpandButtons.Size = new System.Drawing.Size(160, 24);
            checkBoxExpandButtons.TabIndex = 0;
            checkBoxExpandButtons.Text = "Show expand buttons";
            checkBoxExpandButtons.UseVisualStyleBackColor = true;
            checkBoxExpandButtons.CheckedChanged += CheckBoxExpandButtonsOnCheckedChanged;
            checkBoxCustomIndent.FlatStyle = FlatStyle.System;
            checkBoxCustomIndent.Location = new System.Drawing.Point(0, 32);
            checkBoxCustomIndent.Name = "checkBoxCustomIndent";
            checkBoxCustomIndent.Size = new System.Drawing.Size(160, 24);
            checkBoxCustomIndent.TabIndex = 1;
            checkBoxCustomIndent.Text = "Custom indent:";
            checkBoxCustomIndent.UseVisualStyleBackColor = true;
            checkBoxCustomIndent.CheckedChanged += CheckBoxCustomOnCheckedChanged;
            trackBarIndent.Location = new System.Drawing.Point(24, 64);
            trackBarIndent.Maximum = 64;
            trackBarIndent.Name = "trackBarIndent";
            trackBarIndent.Size = new System.Drawing.Size(136, 45);
            trackBarIndent.TabIndex = 2;
            trackBarIndent.TickFrequency = 4;
            trackBarIndent.TickStyle = System.Windows.Forms.TickStyle.Both;
            trackBarIndent.ValueChanged += TrackBarIndentOnValueChanged;
            AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            Controls.Add(trackBarIndent);
            Controls.Add(checkBoxCustomIndent);
            Controls.Add(checkBoxExpandButtons);
            Name = "ItemHierarchyOptionsControl";
            Size = new System.Drawing.Size(160, 112);
            ((System.ComponentModel.ISupportInitialize)(this.trackBarIndent)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
