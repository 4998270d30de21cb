namespace ComponentOwl.BetterListView.Samples.CSharp {
    partial class DataBindOptionsControl {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing) {
            if(disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent() {
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.radioButtonDataSourceDataView = new System.Windows.Forms.RadioButton();
            this.radioButtonDataSourceArrayString = new System.Windows.Forms.RadioButton();
            this.radioButtonDataSoureDataTable = new System.Windows.Forms.RadioButton();
            this.radioButtonDataSourceListPerson = new System.Windows.Forms.RadioButton();
            this.checkBoxOptionsBindPosition = new System.Windows.Forms.CheckBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.comboBoxOptionsColumnBindingMethod = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.radioButtonDataSourceDataView);
            this.groupBox1.Controls.Add(this.radioButtonDataSourceArrayString);
            this.groupBox1.Controls.Add(this.radioButtonDataSoureDataTable);
            this.groupBox1.Controls.Add(this.radioButtonDataSourceListPerson);
            this.groupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.groupBox1.Location = new System.Drawing.Point(0, 0);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(256, 232);
            this.groupBox1.TabIndex = 4;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Data source type";
            // 
            // radioButtonDataSourceDataView
            // 
            this.radioButtonDataSourceDataView.Appearance = System.Windows.Forms.Appearance.Button;
            this.radioButtonDataSourceDataView.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.radioButtonDataSourceDataView.Location = new System.Drawing.Point(16, 176);
            this.radioButtonDataSourceDataView.Name = "radioButtonDataSourceDataView";
            this.radioButtonDataSourceDataView.Size = new System.Drawing.Size(224, 40);
            this.radioButtonDataSourceDataView.TabIndex = 10;
            this.radioButtonDataSourceDataView.TabStop = true;
            this.radioButtonDataSourceDataView.Text = "DataView";
            this.radioButtonDataSourceDataView.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.radioButtonDataSourceDataView.UseVisualStyleBackColor = true;
            this.radioButtonDataSourceDataView.CheckedChanged += new System.EventHandler(this.RadioButtonObjectOnCheckedChanged);
            // 
            // radioButtonDataSourceArrayString
            // 
            this.radioButtonDataSourceArrayString.Appearance = System.Windows.Forms.Appearance.Button;
            this.radioButtonDataSourceArrayString.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.radioButtonDataSourceArrayString.Location = new System.Drawing.Point(16, 32);
            this.radioButtonDataSourceArrayString.Name = "radioButtonDataSourceArrayString";
            this.radioButtonDataSourceArrayString.Size = new System.Drawing.Size(224, 40);
            this.radioButtonDataSourceArrayString.TabIndex = 7;
            this.radioButtonDataSourceArrayString.TabStop = true;
            this.radioButtonDataSourceArrayString.Text = "String[]";
            this.radioButtonDataSourceArrayString.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.radioButtonDataSourceArrayString.UseVisualStyleBackColor = true;
            this.radioButtonDataSourceArrayString.CheckedChanged += new System.EventHandler(this.RadioButtonObjectOnCheckedChanged);
            // 
            // radioButtonDataSoureDataTable
            // 
            this.radioButtonDataSoureDataTable.Appearance = System.Windows.Forms.Appearance.Button;
            this.radioButtonDataSoureDataTable.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.radioButtonDataSoureDataTable.Location = new System.Drawing.Point(16, 128);
            this.radioButtonDataSoureDataTable.Name = "radioButtonDataSoureDataTable";
            this.radioButtonDataSoureDataTable.Size = new System.Drawing.Size(224, 40);
            this.radioButtonDataSoureDataTable.TabIndex = 9;
            this.radioButtonDataSoureDataTable.TabStop = true;
            this.radioButtonDataSoureDataTable.Text = "DataTable";
            this.radioButtonDataSoureDataTable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.radioButtonDataSoureDataTable.UseVisualStyleBackColor = true;
            this.radioButtonDataSoureDataTable.CheckedChanged += new System.EventHandler(this.RadioButtonObjectOnCheckedChanged);
            // 
            // radioButtonDataSourceListPerson
            // 
            this.radioButtonDataSourceListPerson.Appearance = System.Windows.Forms.Appearance.Button;
            this.radioButtonDataSourceListPerson.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.radioButtonDataSourceListPerson.Location = new System.Drawing.Point(16, 80);
            this.radioButtonDataSourceListPerson.Name = "radioButtonDataSourceListPerson";
            this.radioButtonDataSourceListPerson.Size = new System.Drawing.Size(224, 40);
            this.radioButtonDataSourceListPerson.TabIndex = 8;
            this.radioButtonDataSourceListPerson.TabStop = true;
            this.radioButtonDataSourceListPerson.Text = "List<Person>";
            this.radioButtonDataSourceListPerson.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.radioButtonDataSourceListPerson.UseVisualStyleBackColor = true;
            this.radioButtonDataSourceListPerson.CheckedChanged += new System.EventHandler(this.RadioButtonObjectOnCheckedChanged);
            // 
            // checkBoxOptionsBindPosition
            // 
            this.checkBoxOptionsBindPosition.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.checkBoxOptionsBindPosition.Location = new System.Drawing.Point(16, 104);
            this.checkBoxOptionsBindPosition.Name = "checkBoxOptionsBindPosition";
            this.checkBoxOptionsBindPosition.Size = new System.Drawing.Size(232, 24);
            this.checkBoxOptionsBindPosition.TabIndex = 5;
            this.checkBoxOptionsBindPosition.Text = "Bind position";
            this.checkBoxOptionsBindPosition.UseVisualStyleBackColor = true;
            this.checkBoxOptionsBindPosition.CheckedChanged += new System.EventHandler(this.CheckBoxOptionsOnCheckedChanged);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.comboBoxOptionsColumnBindingMethod);
            this.groupBox2.Controls.Add(this.label1);
            this.groupBox2.Controls.Add(this.checkBoxOptionsBindPosition);
            this.groupBox2.Location = new System.Drawing.Point(0, 248);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(256, 144);
            this.groupBox2.TabIndex = 8;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Data binding options";
            // 
            // comboBoxOptionsColumnBindingMethod
            // 
            this.comboBoxOptionsColumnBindingMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxOptionsColumnBindingMethod.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.comboBoxOptionsColumnBindingMethod.FormattingEnabled = true;
            this.comboBoxOptionsColumnBindingMethod.Items.AddRange(new object[] {
            "None",
            "Bind columns",
            "Custom"});
            this.comboBoxOptionsColumnBindingMethod.Location = new System.Drawing.Point(16, 56);
            this.comboBoxOptionsColumnBindingMethod.Name = "comboBoxOptionsColumnBindingMethod";
            this.comboBoxOptionsColumnBindingMethod.Size = new System.Drawing.Size(232, 21);
            this.comboBoxOptionsColumnBindingMethod.TabIndex = 8;
            this.comboBoxOptionsColumnBindingMethod.SelectedIndexChanged += new System.EventHandler(this.ComboBoxOptionsColumnBindingMethodOnSelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.label1.Location = new System.Drawing.Point(16, 32);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(232, 24);
            this.label1.TabIndex = 7;
            this.label1.Text = "Column binding method:";
            // 
            // DataBindOptionsControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.Name = "DataBindOptionsControl";
            this.Size = new System.Drawing.Size(256, 392);
            this.groupBox1.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.CheckBox checkBoxOptionsBindPosition;
        private System.Windows.Forms.RadioButton radioButtonDataSourceDataView;
        private System.Windows.Forms.RadioButton radioButtonDataSourceArrayString;
        private System.Windows.Forms.RadioButton radioButtonDataSoureDataTable;
        private System.Windows.Forms.RadioButton radioButtonDataSourceListPerson;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.ComboBox comboBoxOptionsColumnBindingMethod;
        private System.Windows.Forms.Label label1;
    }
}
