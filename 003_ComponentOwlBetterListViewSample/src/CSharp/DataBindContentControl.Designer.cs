using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp {
  internal sealed partial class DataBindContentControl {
    private IContainer components;
    private BetterListView listView;
    private Label label1;
    private Label label2;
    private DataGridView dataGridView;
    private Button buttonAddListView;
    private Button buttonRemoveListView;

    private void InitializeComponent() {
      ComponentResourceManager resources = new ComponentResourceManager(typeof(DataBindContentControl));
      this.label1 = new Label();
      this.label2 = new Label();
      this.dataGridView = new DataGridView();
      this.buttonAddListView = new Button();
      this.buttonRemoveListView = new Button();
      this.listView = new BetterListView();
      ((ISupportInitialize) this.dataGridView).BeginInit();
      ((ISupportInitialize) this.listView).BeginInit();
      this.SuspendLayout();
      //
      // label1
      //
      this.label1.Location = new Point(0, 0);
      this.label1.Name = "label1";
      this.label1.Size = new Size(448, 23);
      this.label1.TabIndex = 0;
      this.label1.Text = "Bound Better ListView";
      //
      // label2
      //
      this.label2.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      this.label2.Location = new Point(0, 296);
      this.label2.Name = "label2";
      this.label2.Size = new Size(512, 23);
      this.label2.TabIndex = 2;
      this.label2.Text = "Bound DataGridView";
      //
      // dataGridView
      //
      this.dataGridView.AllowUserToAddRows = false;
      this.dataGridView.AllowUserToDeleteRows = false;
      this.dataGridView.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      this.dataGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
      this.dataGridView.Location = new Point(0, 328);
      this.dataGridView.Name = "dataGridView";
      this.dataGridView.Size = new Size(512, 240);
      this.dataGridView.TabIndex = 3;
      this.dataGridView.CellEndEdit += this.DataGridViewOnCellEndEdit;
      //
      // buttonAddListView
      //
      this.buttonAddListView.Anchor = AnchorStyles.Top | AnchorStyles.Right;
      this.buttonAddListView.Image = (Image) resources.GetObject("buttonAddListView.Image");
      this.buttonAddListView.Location = new Point(456, 0);
      this.buttonAddListView.Name = "buttonAddListView";
      this.buttonAddListView.Size = new Size(24, 24);
      this.buttonAddListView.TabIndex = 4;
      this.buttonAddListView.TextImageRelation = TextImageRelation.ImageBeforeText;
      this.buttonAddListView.UseVisualStyleBackColor = true;
      this.buttonAddListView.Click += this.ButtonAddListViewOnClick;
      //
      // buttonRemoveListView
      //
      this.buttonRemoveListView.Anchor = AnchorStyles.Top | AnchorStyles.Right;
      this.buttonRemoveListView.Image = (Image) resources.GetObject("buttonRemoveListView.Image");
      this.buttonRemoveListView.Location = new Point(488, 0);
      this.buttonRemoveListView.Name = "buttonRemoveListView";
      this.buttonRemoveListView.Size = new Size(24, 24);
      this.buttonRemoveListView.TabIndex = 6;
      this.buttonRemoveListView.TextImageRelation = TextImageRelation.ImageBeforeText;
      this.buttonRemoveListView.UseVisualStyleBackColor = true;
      this.buttonRemoveListView.Click += this.ButtonRemoveListViewOnClick;
      //
      // listView
      //
      this.listView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      this.listView.Location = new Point(0, 32);
      this.listView.Name = "listView";
      this.listView.Size = new Size(512, 248);
      this.listView.TabIndex = 1;
      //
      // DataBindContentControl
      //
      this.AutoScaleDimensions = new SizeF(96f, 96f);
      this.AutoScaleMode = AutoScaleMode.Dpi;
      this.Controls.Add(this.buttonRemoveListView);
      this.Controls.Add(this.buttonAddListView);
      this.Controls.Add(this.dataGridView);
      this.Controls.Add(this.label2);
      this.Controls.Add(this.label1);
      this.Controls.Add(this.listView);
      this.Name = "DataBindContentControl";
      this.Size = new Size(512, 568);
      ((ISupportInitialize) this.dataGridView).EndInit();
      ((ISupportInitialize) this.listView).EndInit();
      this.ResumeLayout(false);
    }
  }
}
