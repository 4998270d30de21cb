/*
 * Sets up a two-column details list view once, then fills it with ItemCount numbered rows. The
 * fill runs at construction and again on each click of the button. Each fill is timed, and the
 * label shows the elapsed milliseconds.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp {
	/// <summary>
	/// Fills a list view with many items at once, inside a single BeginUpdate/EndUpdate bracket.
	/// </summary>
	[ToolboxItem(false)]
	internal sealed class PerformanceSampleContentControl : UserControl {

		#region Fields
		private const int ItemCount = 10000;

		private BetterListView listView;
		private Button buttonFill;
		private Label labelTime;
		#endregion

		#region Properties
		/// <summary>
		/// Gets the list view filled by this control.
		/// </summary>
		public BetterListView ListView {
			get { return this.listView; }
		}
		#endregion

		#region Constructors
		/// <summary>
		/// Initializes a new instance of the PerformanceSampleContentControl class.
		/// </summary>
		public PerformanceSampleContentControl() {
			InitializeComponent();

			// In the designer the constructor stops after InitializeComponent, so neither columns
			// nor items are built at design time.
			if (LicenseManager.UsageMode == LicenseUsageMode.Designtime) {
				return;
			}

			this.listView.BeginUpdate();
			this.listView.Columns.Add("Item", 160);
			this.listView.Columns.Add("Number", 96);
			this.listView.Font = WinFormsUtils.CreateFont();
			this.listView.FullRowSelect = true;
			this.listView.View = BetterListViewView.Details;
			this.listView.EndUpdate();

			FillItems();
		}
		#endregion

		#region Methods
		/// <summary>
		/// Replaces the items of the list view with new ones. All of them go in between BeginUpdate and
		/// EndUpdate, so the list lays itself out and redraws once, not once per item.
		/// </summary>
		private void FillItems() {
			var stopwatch = Stopwatch.StartNew();

			this.listView.BeginUpdate();
			// Clearing first keeps the list at ItemCount rows however often the button is clicked,
			// instead of adding another batch each time.
			this.listView.Items.Clear();
			var items = new BetterListViewItem[ItemCount];
			for (int index = 0; index < ItemCount; index++) {
				// Index 0 gives the row "Item 1" / "1", and the last index gives "Item 10000" /
				// "10000".
				items[index] = new BetterListViewItem(new[] { string.Format("Item {0}", index + 1), (index + 1).ToString() });
			}
			// All rows are built first and handed over in one AddRange call, rather than added one
			// by one.
			this.listView.Items.AddRange(items);
			this.listView.EndUpdate();

			stopwatch.Stop();
			// The measured time covers the Clear, building the rows, the AddRange and the
			// EndUpdate.
			this.labelTime.Text = string.Format("{0} items added in {1} ms.", ItemCount, stopwatch.ElapsedMilliseconds);
		}
		#endregion

		#region Event Handlers
		private void ButtonFillOnClick(object sender, EventArgs eventArgs) {
			FillItems();
		}
		#endregion

		#region Initialization
		private void InitializeComponent() {
			this.listView = new BetterListView();
			this.buttonFill = new Button();
			this.labelTime = new Label();
			((ISupportInitialize)this.listView).BeginInit();
			this.SuspendLayout();
			this.listView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.listView.Location = new Point(0, 0);
			this.listView.Name = "listView";
			this.listView.Size = new Size(400, 256);
			this.listView.TabIndex = 0;
			this.buttonFill.Anchor = AnchorStyles.Left | AnchorStyles.Bottom;
			this.buttonFill.FlatStyle = FlatStyle.System;
			this.buttonFill.Location = new Point(0, 268);
			this.buttonFill.Name = "buttonFill";
			this.buttonFill.Size = new Size(120, 24);
			this.buttonFill.TabIndex = 1;
			this.buttonFill.Text = "Fill again";
			this.buttonFill.UseVisualStyleBackColor = true;
			this.buttonFill.Click += ButtonFillOnClick;
			this.labelTime.Anchor = AnchorStyles.Left | AnchorStyles.Bottom | AnchorStyles.Right;
			this.labelTime.FlatStyle = FlatStyle.System;
			this.labelTime.Location = new Point(136, 268);
			this.labelTime.Name = "labelTime";
			this.labelTime.Size = new Size(264, 24);
			this.labelTime.TabIndex = 2;
			this.labelTime.TextAlign = ContentAlignment.MiddleLeft;
			this.AutoScaleDimensions = new SizeF(96F, 96F);
			this.AutoScaleMode = AutoScaleMode.Dpi;
			this.Controls.Add(this.labelTime);
			this.Controls.Add(this.buttonFill);
			this.Controls.Add(this.listView);
			this.Name = "PerformanceSampleContentControl";
			this.Size = new Size(400, 296);
			((ISupportInitialize)this.listView).EndInit();
			this.ResumeLayout(false);
		}
		#endregion
	}
}
