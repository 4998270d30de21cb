/*
 * Lets the user pick which inputs start label editing on a given list view by toggling four check
 * boxes, one per activation flag. CurrentLabelEditActivation converts between the check box states
 * and a combined flags value, and UpdateView copies that value to the list view. The list-view
 * constructor seeds the check boxes with the default while isUpdating suppresses the change
 * handler, then applies the result once. After that, each check box change reapplies the whole
 * set.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;

using ComponentOwl.Samples;


namespace ComponentOwl.BetterListView.Samples.CSharp {
    
    /// <summary>
    /// Implements a control for setting of label edit activation.
    /// </summary>
    [ToolboxItem(false)]
    internal sealed class LabelEditOptionsControl : UserControl {
        
        #region -= constants =-
        
        /// <summary>
        /// Only keyboard activation (the F2 key) is on when the control is first shown.
        /// </summary>
        private const BetterListViewLabelEditActivation DefaultLabelEditActivation = BetterListViewLabelEditActivation.Keyboard;

        #endregion


        #region -= private properties =-
        
        /// <summary>
        /// Gets or sets current label edit activation.
        /// </summary>
        private BetterListViewLabelEditActivation CurrentLabelEditActivation {
            get {
                // Starts with no flags and adds one per checked box. With Keyboard and
                // Single-click checked, the result is Keyboard | SingleClick. With none checked,
                // it stays None.
                BetterListViewLabelEditActivation labelEditActivation = BetterListViewLabelEditActivation.None;
                if (checkBoxActivationKeyboard.Checked) {
                    labelEditActivation |= BetterListViewLabelEditActivation.Keyboard;
                }
                if (checkBoxActivationSingleClick.Checked) {
                    labelEditActivation |= BetterListViewLabelEditActivation.SingleClick;
                }
                if (checkBoxActivationImmediate.Checked) {
                    labelEditActivation |= BetterListViewLabelEditActivation.Immediate;
                }
                if (checkBoxActivationClickThrough.Checked) {
                    labelEditActivation |= BetterListViewLabelEditActivation.ClickThrough;
                }
                return labelEditActivation;
            }
            set {
                // Each box is checked only when its whole flag is present in value, so setting
                // Keyboard alone unchecks the other three. Each assignment can raise
                // CheckedChanged.
                checkBoxActivationKeyboard.Checked = ((value & BetterListViewLabelEditActivation.Keyboard) == BetterListViewLabelEditActivation.Keyboard);
                checkBoxActivationSingleClick.Checked = ((value & BetterListViewLabelEditActivation.SingleClick) == BetterListViewLabelEditActivation.SingleClick);
                checkBoxActivationImmediate.Checked = ((value & BetterListViewLabelEditActivation.Immediate) == BetterListViewLabelEditActivation.Immediate);
                checkBoxActivationClickThrough.Checked = ((value & BetterListViewLabelEditActivation.ClickThrough) == BetterListViewLabelEditActivation.ClickThrough);
            }
        }

        #endregion


        #region -= private fields =-
        
        /// <summary>
        /// List view to work with.
        /// </summary>
        private readonly BetterListView listView;
        
        /// <summary>
        /// Specifies whether control is currently being updated.
        /// </summary>
        private readonly bool isUpdating;
        
        #endregion
        
        
        #region -= constructors =-
        
        /// <summary>
        /// Initializes a new instance of <see cref="LabelEditOptionsControl"/>.
        /// </summary>
        public LabelEditOptionsControl() {
            // This constructor leaves listView unset and applies no activation.
            InitializeComponent();
        }

        /// <summary>
        /// Initializes a new instance of <see cref="LabelEditOptionsControl"/>.
        /// </summary>
        /// <param name="listView">List view to work with.</param>
        public LabelEditOptionsControl(BetterListView listView) {
            this.listView = listView;
            InitializeComponent();
            // Setting the check boxes below can raise CheckedChanged up to four times. With
            // isUpdating true, the handler returns without touching the list view.
            isUpdating = true;
            CurrentLabelEditActivation = DefaultLabelEditActivation;
            isUpdating = false;
            // Applies the default to the list view once, after all boxes reflect it.
            UpdateView();
        }
        
        #endregion


        #region -= private methods =-
        
        /// <summary>
        /// Updates view.
        /// </summary>
        private void UpdateView() {
            // Reads the flags from the check boxes each time, so the list view gets the full
            // current combination rather than just the box that changed.
            listView.LabelEditActivation = CurrentLabelEditActivation;
        }
        
        /// <summary>
        /// Handles <see cref="CheckBox.CheckedChanged"/> event for one of the label edit activation check boxes.
        /// </summary>
        /// <param name="sender">Source of the event.</param>
        /// <param name="eventArgs">Event data.</param>
        private void CheckBoxActivationOnCheckedChanged(object sender, EventArgs eventArgs) {
            // Prevent multiple updates
            if (isUpdating) {
                // Taken only while the constructor is setting the initial state.
                return;
            }
            UpdateView();
        }
        
        #endregion


        #region -= public methods =-
        
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region -= Windows Form Designer generated code =-

        /// <summary>
        /// This method is required for Windows Forms designer support.
        /// Do not change the method contents inside the source code editor. The Forms designer might
        /// not be able to load the code.
        /// </summary>
        private void InitializeComponent() {
            this.groupBox1 = new GroupBox();
            this.checkBoxActivationImmediate = new CheckBox();
            this.checkBoxActivationSingleClick = new CheckBox();
            this.checkBoxActivationKeyboard = new CheckBox();
            this.checkBoxActivationClickThrough = new CheckBox();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.checkBoxActivationClickThrough);
            this.groupBox1.Controls.Add(this.checkBoxActivationImmediate);
            this.groupBox1.Controls.Add(this.checkBoxActivationSingleClick);
            this.groupBox1.Controls.Add(this.checkBoxActivationKeyboard);
            this.groupBox1.FlatStyle = FlatStyle.System;
            this.groupBox1.Location = new System.Drawing.Point(0, 0);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(176, 144);
            this.groupBox1.TabIndex = 0;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Label edit activation";
            // 
            // checkBoxActivationImmediate
            // 
            this.checkBoxActivationImmediate.FlatStyle = FlatStyle.System;
            this.checkBoxActivationImmediate.Location = new System.Drawing.Point(16, 80);
            this.checkBoxActivationImmediate.Name = "checkBoxActivationImmediate";
            this.checkBoxActivationImmediate.Size = new System.Drawing.Size(152, 24);
            this.checkBoxActivationImmediate.TabIndex = 2;
            this.checkBoxActivationImmediate.Text = "Immediate";
            this.checkBoxActivationImmediate.UseVisualStyleBackColor = true;
            this.checkBoxActivationImmediate.CheckedChanged += CheckBoxActivationOnCheckedChanged;
            // 
            // checkBoxActivationSingleClick
            // 
            this.checkBoxActivationSingleClick.FlatStyle = FlatStyle.System;
            this.checkBoxActivationSingleClick.Location = new System.Drawing.Point(16, 56);
            this.checkBoxActivationSingleClick.Name = "checkBoxActivationSingleClick";
            this.checkBoxActivationSingleClick.Size = new System.Drawing.Size(152, 24);
            this.checkBoxActivationSingleClick.TabIndex = 1;
            this.checkBoxActivationSingleClick.Text = "Single-click";
            this.checkBoxActivationSingleClick.UseVisualStyleBackColor = true;
            this.checkBoxActivationSingleClick.CheckedChanged += CheckBoxActivationOnCheckedChanged;
            // 
            // checkBoxActivationKeyboard
            // 
            this.checkBoxActivationKeyboard.FlatStyle = FlatStyle.System;
            this.checkBoxActivationKeyboard.Location = new System.Drawing.Point(16, 32);
            this.checkBoxActivationKeyboard.Name = "checkBoxActivationKeyboard";
            this.checkBoxActivationKeyboard.Size = new System.Drawing.Size(152, 24);
            this.checkBoxActivationKeyboard.TabIndex = 0;
            this.checkBoxActivationKeyboard.Text = "Keyboard (F2 key)";
            this.checkBoxActivationKeyboard.UseVisualStyleBackColor = true;
            this.checkBoxActivationKeyboard.CheckedChanged += CheckBoxActivationOnCheckedChanged;
            // 
            // checkBoxActivationClickThrough
            // 
            this.checkBoxActivationClickThrough.FlatStyle = FlatStyle.System;
            this.checkBoxActivationClickThrough.Location = new System.Drawing.Point(16, 104);
            this.checkBoxActivationClickThrough.Name = "checkBoxActivationClickThrough";
            this.checkBoxActivationClickThrough.Size = new System.Drawing.Size(152, 24);
            this.checkBoxActivationClickThrough.TabIndex = 3;
            this.checkBoxActivationClickThrough.Text = "Click-through";
            this.checkBoxActivationClickThrough.UseVisualStyleBackColor = true;
            this.checkBoxActivationClickThrough.CheckedChanged += CheckBoxActivationOnCheckedChanged;
            // 
            // LabelEditOptionsControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = AutoScaleMode.Dpi;
            this.Controls.Add(this.groupBox1);
            this.Name = "LabelEditOptionsControl";
            this.Size = new System.Drawing.Size(176, 144);
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private IContainer components;
        private GroupBox groupBox1;
        private CheckBox checkBoxActivationSingleClick;
        private CheckBox checkBoxActivationKeyboard;
        private CheckBox checkBoxActivationImmediate;
        private CheckBox checkBoxActivationClickThrough;
        #endregion

        #endregion
    }
}
