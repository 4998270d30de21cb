namespace ComponentOwl.BetterListView.Samples.CSharp {
	partial class ItemFormatOptionsControl {
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing) {
			if( disposing && (this.components != null) )
				this.components.Dispose();
			base.Dispose( disposing );
		}

		#region Component Designer generated code

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {

			// Component initialization
			this.checkBoxFormat						= new System.Windows.Forms.CheckBox();
			this.SuspendLayout();
			// 
			// checkBoxFormat
			// 
			this.checkBoxFormat.Checked				= true;
			this.checkBoxFormat.CheckState			= System.Windows.Forms.CheckState.Checked;
			this.checkBoxFormat.Location			= new System.Drawing.Point(8, 8);
			this.checkBoxFormat.Name				= "checkBoxFormat";
			this.checkBoxFormat.Size				= new System.Drawing.Size(144, 24);
			this.checkBoxFormat.TabIndex			= 0;
			this.checkBoxFormat.Text				= "Enable formatting";
			this.checkBoxFormat.UseVisualStyleBackColor = true;
			this.checkBoxFormat.CheckedChanged		+= new System.EventHandler(this.CheckBoxFormatCheckedChanged);
			// 
			// ItemFormatOptionsControl
			// 
			this.AutoScaleDimensions				= new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode						= System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.checkBoxFormat);
			this.Name								= "ItemFormatOptionsControl";
			this.Size								= new System.Drawing.Size(160, 40);
			this.ResumeLayout(false);

		}
		#endregion

		#region Component fields
		private System.Windows.Forms.CheckBox checkBoxFormat;
		#endregion

	}
}
