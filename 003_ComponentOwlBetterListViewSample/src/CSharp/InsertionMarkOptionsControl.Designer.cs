namespace ComponentOwl.BetterListView.Samples.CSharp
{
    sealed partial class InsertionMarkOptionsControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.comboBoxView = new System.Windows.Forms.ComboBox();
            this.comboBoxInsertionMarkPlacement = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.checkBoxCustomColor = new System.Windows.Forms.CheckBox();
            this.checkBoxEnabled = new System.Windows.Forms.CheckBox();
            this.label3 = new System.Windows.Forms.Label();
            this.trackBarInsertionMarkOffset = new System.Windows.Forms.TrackBar();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarInsertionMarkOffset)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.label1.Location = new System.Drawing.Point(0, 0);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(208, 23);
            this.label1.TabIndex = 0;
            this.label1.Text = "View:";
            // 
            // comboBoxView
            // 
            this.comboBoxView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxView.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.comboBoxView.FormattingEnabled = true;
            this.comboBoxView.Location = new System.Drawing.Point(0, 24);
            this.comboBoxView.Name = "comboBoxView";
            this.comboBoxView.Size = new System.Drawing.Size(208, 21);
            this.comboBoxView.TabIndex = 1;
            this.comboBoxView.SelectedIndexChanged += new System.EventHandler(this.ComboBoxViewOnSelectedIndexChanged);
            // 
            // comboBoxInsertionMarkPlacement
            // 
            this.comboBoxInsertionMarkPlacement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxInsertionMarkPlacement.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.comboBoxInsertionMarkPlacement.FormattingEnabled = true;
            this.comboBoxInsertionMarkPlacement.Items.AddRange(new object[] {
            "inside group",
            "after first item",
            "inside first item",
            "before first child",
            "after last child (level 1)",
            "after last child (level 0)"});
            this.comboBoxInsertionMarkPlacement.Location = new System.Drawing.Point(0, 88);
            this.comboBoxInsertionMarkPlacement.Name = "comboBoxInsertionMarkPlacement";
            this.comboBoxInsertionMarkPlacement.Size = new System.Drawing.Size(208, 21);
            this.comboBoxInsertionMarkPlacement.TabIndex = 3;
            this.comboBoxInsertionMarkPlacement.SelectedIndexChanged += new System.EventHandler(this.ComboBoxPlacementOnSelectedIndexChanged);
            // 
            // label2
            // 
            this.label2.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.label2.Location = new System.Drawing.Point(0, 64);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(208, 23);
            this.label2.TabIndex = 2;
            this.label2.Text = "Insertion mark placement:";
            // 
            // checkBoxCustomColor
            // 
            this.checkBoxCustomColor.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.checkBoxCustomColor.Location = new System.Drawing.Point(0, 128);
            this.checkBoxCustomColor.Name = "checkBoxCustomColor";
            this.checkBoxCustomColor.Size = new System.Drawing.Size(208, 24);
            this.checkBoxCustomColor.TabIndex = 4;
            this.checkBoxCustomColor.Text = "Custom color";
            this.checkBoxCustomColor.UseVisualStyleBackColor = true;
            this.checkBoxCustomColor.CheckedChanged += new System.EventHandler(this.CheckBoxCustomColorOnCheckedChanged);
            // 
            // checkBoxEnabled
            // 
            this.checkBoxEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.checkBoxEnabled.Location = new System.Drawing.Point(0, 160);
            this.checkBoxEnabled.Name = "checkBoxEnabled";
            this.checkBoxEnabled.Size = new System.Drawing.Size(208, 24);
            this.checkBoxEnabled.TabIndex = 5;
            this.checkBoxEnabled.Text = "Enabled";
            this.checkBoxEnabled.UseVisualStyleBackColor = true;
            this.checkBoxEnabled.CheckedChanged += new System.EventHandler(this.CheckBoxEnabledOnCheckedChanged);
            // 
            // label3
            // 
            this.label3.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.label3.Location = new System.Drawing.Point(0, 200);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(208, 23);
            this.label3.TabIndex = 6;
            this.label3.Text = "Custom offset:";
            // 
            // trackBarInsertionMarkOffset
            // 
            this.trackBarInsertionMarkOffset.Location = new System.Drawing.Point(0, 224);
            this.trackBarInsertionMarkOffset.Maximum = 64;
            this.trackBarInsertionMarkOffset.Name = "trackBarInsertionMarkOffset";
            this.trackBarInsertionMarkOffset.Size = new System.Drawing.Size(208, 42);
            this.trackBarInsertionMarkOffset.TabIndex = 7;
            this.trackBarInsertionMarkOffset.TickFrequency = 8;
            this.trackBarInsertionMarkOffset.TickStyle = System.Windows.Forms.TickStyle.Both;
            this.trackBarInsertionMarkOffset.ValueChanged += new System.EventHandler(this.TrackBarInsertionMarkOffsetValueChanged);
            // 
            // InsertionMarkOptionsControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.trackBarInsertionMarkOffset);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.checkBoxEnabled);
            this.Controls.Add(this.checkBoxCustomColor);
            this.Controls.Add(this.comboBoxInsertionMarkPlacement);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.comboBoxView);
            this.Controls.Add(this.label1);
            this.Name = "InsertionMarkOptionsControl";
            this.Size = new System.Drawing.Size(208, 272);
            ((System.ComponentModel.ISupportInitialize)(this.trackBarInsertionMarkOffset)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox comboBoxView;
        private System.Windows.Forms.ComboBox comboBoxInsertionMarkPlacement;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.CheckBox checkBoxCustomColor;
        private System.Windows.Forms.CheckBox checkBoxEnabled;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TrackBar trackBarInsertionMarkOffset;
    }
}
