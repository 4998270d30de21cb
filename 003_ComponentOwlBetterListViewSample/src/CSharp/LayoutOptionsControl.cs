/*
 * Shows five sliders that edit the current group and item layouts of a BetterListView, and applies
 * each change straight to the list. The constructor that takes a list works out each slider's
 * range from the list's current layouts and sets its starting position. While it does so, the
 * isUpdating flag keeps the change handlers quiet. After that, each ValueChanged handler records
 * which slider moved in lastModifiedValue and calls UpdateView. UpdateView writes all five slider
 * values back into the layouts inside one BeginUpdate/EndUpdate pair.
 */
namespace ComponentOwl.BetterListView.Samples.CSharp {
	using System;
	using System.ComponentModel;
	using System.Windows.Forms;

	/// <summary>
	/// Allows to change layout options of the given layout instance: items or groups.
	/// </summary>
	/// <seealso cref="System.Windows.Forms.UserControl"/>
	[ToolboxItem(false)]
	sealed class LayoutOptionsControl : UserControl {

		const int MinimumPadding = 0;

		const int MaximumPadding = 32;

		const int DefaultGroupTextPadding = 4;

		const int DefaultItemOuterPadding = 2;

		const int DefaultItemInnerPadding = 2;

		/// <summary>
		/// Set only by the constructor that takes a list; UpdateView reads the layouts through it.
		/// </summary>
		readonly BetterListView listView;

		/// <summary>
		/// True only while the constructor sets up the sliders, so that changing Minimum, Maximum
		/// or Value there does not run UpdateView or overwrite lastModifiedValue.
		/// </summary>
		readonly bool isUpdating;

		/// <summary>
		/// Which slider the user moved last; it is set to None once the constructor has finished
		/// setting up the sliders.
		/// </summary>
		LastModifiedValue lastModifiedValue;

		IContainer components;

		Label label1;

		TrackBar trackBarGroupSize;

		TrackBar trackBarGroupTextPadding;

		Label label2;

		TrackBar trackBarItemOuterPadding;

		Label label3;

		TrackBar trackBarItemInnerPadding;

		Label label4;

		TrackBar trackBarItemSize;

		Label label6;

		GroupBox groupBox1;

		GroupBox groupBox2;

		/// <summary>
		/// Specifies the last modified value.
		/// </summary>
		public LastModifiedValue LastModifiedValue {
			get { return this.lastModifiedValue; }
		}

		/// <summary>
		/// Each Current* property reads or writes its slider's Value directly, so the slider
		/// position is the only place the setting is kept.
		/// </summary>
		int CurrentGroupSize {
			get { return this.trackBarGroupSize.Value; }
			set { this.trackBarGroupSize.Value = value; }
		}

		int CurrentGroupTextPadding {
			get { return this.trackBarGroupTextPadding.Value; }
			set { this.trackBarGroupTextPadding.Value = value; }
		}

		int CurrentItemSize {
			get { return this.trackBarItemSize.Value; }
			set { this.trackBarItemSize.Value = value; }
		}

		int CurrentItemOuterPadding {
			get { return this.trackBarItemOuterPadding.Value; }
			set { this.trackBarItemOuterPadding.Value = value; }
		}

		int CurrentItemInnerPadding {
			get { return this.trackBarItemInnerPadding.Value; }
			set { this.trackBarItemInnerPadding.Value = value; }
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="LayoutOptionsControl"/> class.
		/// </summary>
		public LayoutOptionsControl() {
			this.InitializeComponent();
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="LayoutOptionsControl"/> class.
		/// </summary>
		public LayoutOptionsControl(BetterListView listView) : this() {
			this.listView = listView;

			// The handlers are already wired in InitializeComponent, so without this flag the
			// range and value assignments below could apply the layout and record a modification
			// that the user never made.
			this.isUpdating = true;

			var groups = this.listView.LayoutGroupsCurrent;
			// The smallest group size is the larger of the layout's current minimum height and 48
			// plus the vertical image and inner padding. For example, height 40 with paddings 4
			// and 6 gives max(40, 58) = 58, so the range is 58 to 116.
			var minimumGroupSize = Math.Max(groups.MinimumSize.Height, 48 + groups.ImagePadding.Vertical + groups.ElementInnerPadding.Vertical);
			var maximumGroupSize = minimumGroupSize * 2;

			this.trackBarGroupSize.Minimum = minimumGroupSize;
			this.trackBarGroupSize.Maximum = maximumGroupSize;
			this.CurrentGroupSize = minimumGroupSize;

			this.trackBarGroupTextPadding.Minimum = MinimumPadding;
			this.trackBarGroupTextPadding.Maximum = MaximumPadding;
			this.CurrentGroupTextPadding = DefaultGroupTextPadding;

			var items = this.listView.LayoutItemsCurrent;
			// Item size starts from the larger of the two dimensions because UpdateView makes
			// items square. For example, 64 by 48 gives a range of 64 to 128.
			var minimumItemSize = Math.Max(items.ItemWidth, items.ItemHeight);
			var maximumItemSize = minimumItemSize * 2;

			this.trackBarItemSize.Minimum = minimumItemSize;
			this.trackBarItemSize.Maximum = maximumItemSize;
			this.CurrentItemSize = minimumItemSize;

			this.trackBarItemOuterPadding.Minimum = MinimumPadding;
			this.trackBarItemOuterPadding.Maximum = MaximumPadding;
			this.CurrentItemOuterPadding = DefaultItemOuterPadding;

			this.trackBarItemInnerPadding.Minimum = MinimumPadding;
			this.trackBarItemInnerPadding.Maximum = MaximumPadding;
			this.CurrentItemInnerPadding = DefaultItemInnerPadding;
			this.isUpdating = false;

			this.lastModifiedValue = LastModifiedValue.None;
		}

		/// <summary>
		/// Updates view to use selected values.
		/// </summary>
		public void UpdateView() {
			// Wraps all layout assignments so the list refreshes once at EndUpdate instead of
			// after each property.
			this.listView.BeginUpdate();

			// The group minimum size is square, with both sides taken from the one slider.
			this.listView.LayoutGroupsCurrent.MinimumSize = new System.Drawing.Size(this.CurrentGroupSize, this.CurrentGroupSize);
			this.listView.LayoutGroupsCurrent.TextPadding = new Padding(this.CurrentGroupTextPadding);

			var items = this.listView.LayoutItemsCurrent;
			items.ItemWidth = this.CurrentItemSize;
			items.ItemHeight = this.CurrentItemSize;
			// Outer padding is set as a Size with equal width and height. Inner padding and group
			// text padding become a Padding with the same value on all four sides.
			items.ElementOuterPadding = new System.Drawing.Size(this.CurrentItemOuterPadding, this.CurrentItemOuterPadding);
			items.ElementInnerPadding = new Padding(this.CurrentItemInnerPadding);

			this.listView.EndUpdate();
		}

		void TrackBarGroupSizeOnValueChanged(object sender, EventArgs e) {
			if(this.isUpdating) {
				return;
			}

			// Records the slider before applying, so a caller reading LastModifiedValue after the
			// change sees the group size slider.
			this.lastModifiedValue = LastModifiedValue.GroupSize;
			this.UpdateView();
		}

		void TrackBarGroupTextPaddingOnValueChanged(object sender, EventArgs e) {
			if(this.isUpdating) {
				return;
			}

			this.lastModifiedValue = LastModifiedValue.GroupTextPadding;
			this.UpdateView();
		}

		void TrackBarItemSizeOnValueChanged(object sender, EventArgs e) {
			if(this.isUpdating) {
				return;
			}

			this.lastModifiedValue = LastModifiedValue.ItemSize;
			this.UpdateView();
		}

		void TrackBarItemOuterPaddingOnValueChanged(object sender, EventArgs e) {
			if(this.isUpdating) {
				return;
			}

			this.lastModifiedValue = LastModifiedValue.ItemOuterPadding;
			this.UpdateView();
		}

		void TrackBarItemInnerPaddingOnValueChanged(object sender, EventArgs e) {
			if(this.isUpdating) {
				return;
			}

			this.lastModifiedValue = LastModifiedValue.ItemInnerPadding;
			this.UpdateView();
		}

		/// <summary>
		/// Disposes the designer's components container only when managed resources are being
		/// released; the base call then handles the control itself.
		/// </summary>
		protected override void Dispose(bool disposing) {
			if(disposing && this.components != null) {
				this.components.Dispose();
			}

			base.Dispose(disposing);
		}

		/// <summary>
		/// BeginInit/EndInit on the sliders and SuspendLayout defer initialization and layout until
		/// every property below is set. Slider ranges are left to the constructor.
		/// </summary>
		void InitializeComponent() {
			this.label1 = new Label();
			this.trackBarGroupSize = new TrackBar();
			this.trackBarGroupTextPadding = new TrackBar();
			this.label2 = new Label();
			this.trackBarItemOuterPadding = new TrackBar();
			this.label3 = new Label();
			this.trackBarItemInnerPadding = new TrackBar();
			this.label4 = new Label();
			this.trackBarItemSize = new TrackBar();
			this.label6 = new Label();
			this.groupBox1 = new GroupBox();
			this.groupBox2 = new GroupBox();
			((ISupportInitialize)this.trackBarGroupSize).BeginInit();
			((ISupportInitialize)this.trackBarGroupTextPadding).BeginInit();
			((ISupportInitialize)this.trackBarItemOuterPadding).BeginInit();
			((ISupportInitialize)this.trackBarItemInnerPadding).BeginInit();
			((ISupportInitialize)this.trackBarItemSize).BeginInit();
			this.groupBox1.SuspendLayout();
			this.groupBox2.SuspendLayout();
			this.SuspendLayout();
			//
			// label1
			//
			this.label1.FlatStyle = FlatStyle.System;
			this.label1.Location = new System.Drawing.Point(16, 32);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(200, 23);
			this.label1.TabIndex = 0;
			this.label1.Text = "Group size:";
			//
			// trackBarGroupSize
			//
			this.trackBarGroupSize.Location = new System.Drawing.Point(16, 56);
			this.trackBarGroupSize.Name = "trackBarGroupSize";
			this.trackBarGroupSize.Size = new System.Drawing.Size(200, 45);
			this.trackBarGroupSize.TabIndex = 1;
			this.trackBarGroupSize.TickStyle = TickStyle.Both;
			this.trackBarGroupSize.ValueChanged += new EventHandler(this.TrackBarGroupSizeOnValueChanged);
			//
			// trackBarGroupTextPadding
			//
			this.trackBarGroupTextPadding.Location = new System.Drawing.Point(16, 136);
			this.trackBarGroupTextPadding.Name = "trackBarGroupTextPadding";
			this.trackBarGroupTextPadding.Size = new System.Drawing.Size(200, 45);
			this.trackBarGroupTextPadding.TabIndex = 3;
			this.trackBarGroupTextPadding.TickStyle = TickStyle.Both;
			this.trackBarGroupTextPadding.ValueChanged += new EventHandler(this.TrackBarGroupTextPaddingOnValueChanged);
			//
			// label2
			//
			this.label2.FlatStyle = FlatStyle.System;
			this.label2.Location = new System.Drawing.Point(16, 112);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(200, 23);
			this.label2.TabIndex = 2;
			this.label2.Text = "Group text padding:";
			//
			// trackBarItemOuterPadding
			//
			this.trackBarItemOuterPadding.Location = new System.Drawing.Point(16, 136);
			this.trackBarItemOuterPadding.Name = "trackBarItemOuterPadding";
			this.trackBarItemOuterPadding.Size = new System.Drawing.Size(200, 45);
			this.trackBarItemOuterPadding.TabIndex = 5;
			this.trackBarItemOuterPadding.TickStyle = TickStyle.Both;
			this.trackBarItemOuterPadding.ValueChanged += new EventHandler(this.TrackBarItemOuterPaddingOnValueChanged);
			//
			// label3
			//
			this.label3.FlatStyle = FlatStyle.System;
			this.label3.Location = new System.Drawing.Point(16, 112);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(200, 23);
			this.label3.TabIndex = 4;
			this.label3.Text = "Item outer padding:";
			//
			// trackBarItemInnerPadding
			//
			this.trackBarItemInnerPadding.Location = new System.Drawing.Point(16, 216);
			this.trackBarItemInnerPadding.Name = "trackBarItemInnerPadding";
			this.trackBarItemInnerPadding.Size = new System.Drawing.Size(200, 45);
			this.trackBarItemInnerPadding.TabIndex = 7;
			this.trackBarItemInnerPadding.TickStyle = TickStyle.Both;
			this.trackBarItemInnerPadding.ValueChanged += new EventHandler(this.TrackBarItemInnerPaddingOnValueChanged);
			//
			// label4
			//
			this.label4.FlatStyle = FlatStyle.System;
			this.label4.Location = new System.Drawing.Point(16, 192);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(200, 23);
			this.label4.TabIndex = 6;
			this.label4.Text = "Item inner padding:";
			//
			// trackBarItemSize
			//
			this.trackBarItemSize.Location = new System.Drawing.Point(16, 56);
			this.trackBarItemSize.Name = "trackBarItemSize";
			this.trackBarItemSize.Size = new System.Drawing.Size(200, 45);
			this.trackBarItemSize.TabIndex = 11;
			this.trackBarItemSize.TickStyle = TickStyle.Both;
			this.trackBarItemSize.ValueChanged += new EventHandler(this.TrackBarItemSizeOnValueChanged);
			//
			// label6
			//
			this.label6.FlatStyle = FlatStyle.System;
			this.label6.Location = new System.Drawing.Point(16, 32);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(200, 23);
			this.label6.TabIndex = 10;
			this.label6.Text = "Item size:";
			//
			// groupBox1
			//
			this.groupBox1.Controls.Add(this.trackBarGroupSize);
			this.groupBox1.Controls.Add(this.label1);
			this.groupBox1.Controls.Add(this.label2);
			this.groupBox1.Controls.Add(this.trackBarGroupTextPadding);
			this.groupBox1.FlatStyle = FlatStyle.System;
			this.groupBox1.Location = new System.Drawing.Point(0, 0);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(224, 192);
			this.groupBox1.TabIndex = 12;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Selected group layout options";
			//
			// groupBox2
			//
			this.groupBox2.Controls.Add(this.trackBarItemSize);
			this.groupBox2.Controls.Add(this.label3);
			this.groupBox2.Controls.Add(this.trackBarItemOuterPadding);
			this.groupBox2.Controls.Add(this.label6);
			this.groupBox2.Controls.Add(this.label4);
			this.groupBox2.Controls.Add(this.trackBarItemInnerPadding);
			this.groupBox2.FlatStyle = FlatStyle.System;
			this.groupBox2.Location = new System.Drawing.Point(0, 208);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(224, 272);
			this.groupBox2.TabIndex = 13;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "Selected item layout options";
			//
			// LayoutOptionsControl
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = AutoScaleMode.Dpi;
			this.Controls.Add(this.groupBox2);
			this.Controls.Add(this.groupBox1);
			this.Name = "LayoutOptionsControl";
			this.Size = new System.Drawing.Size(224, 480);
			((ISupportInitialize)this.trackBarGroupSize).EndInit();
			((ISupportInitialize)this.trackBarGroupTextPadding).EndInit();
			((ISupportInitialize)this.trackBarItemOuterPadding).EndInit();
			((ISupportInitialize)this.trackBarItemInnerPadding).EndInit();
			((ISupportInitialize)this.trackBarItemSize).EndInit();
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();
			this.ResumeLayout(false);
		}
	}

}
