namespace ComponentOwl.BetterListView.Samples.CSharp {
	partial class InvisibleItemsOptionsControl {
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing) {
			if (disposing && (components != null)) {
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {
            this.buttonReshow = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // buttonReshow
            // 
            this.buttonReshow.Location = new System.Drawing.Point(8, 8);
            this.buttonReshow.Name = "buttonReshow";
            this.buttonReshow.Size = new System.Drawing.Size(128, 48);
            this.buttonReshow.TabIndex = 0;
            this.buttonReshow.Text = "Reshow all items";
            this.buttonReshow.UseVisualStyleBackColor = true;
            this.buttonReshow.Click += new System.EventHandler(this.ButtonReshowClick);
            // 
            // InvisibleItemsOptionsControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.buttonReshow);
            this.Name = "InvisibleItemsOptionsControl";
            this.Size = new System.Drawing.Size(144, 64);
            this.ResumeLayout(false);

		}

		#endregion

		private System.Windows.Forms.Button buttonReshow;
	}
}
