/*
 * Provides three inputs, a track bar for thumbnail size, a combo box for image border style and a
 * numeric box for border thickness, that drive the image layout of the BetterListView passed to
 * the constructor. That constructor sets ranges and defaults while isUpdating is true, so the
 * change events those assignments raise are ignored, and then applies everything at once through
 * UpdateView. After that, each change event calls UpdateView, which reads all three inputs and
 * rewrites the list's current item layout.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
    /// <summary>
    /// Represents control responsible for providing options feature for Thumbnails view.
    /// </summary>
    [ToolboxItem(false)]
    sealed internal class ThumbnailsOptionsControl : UserControl
    {
        #region ~~~ Private fields ~~~

        private readonly BetterListView listView;
        /// <summary>
        /// True only inside the constructor's default-setting block, because readonly fields can
        /// still be assigned in a constructor; after construction it stays false, so every change
        /// event reaches UpdateView.
        /// </summary>
        private readonly bool isUpdating;

        private IContainer components;
        private NumericUpDown numericUpDownBorderThickness;
        private Label label3;
        private ComboBox comboBoxBorderStyle;
        private Label label2;
        private Label label1;
        private TrackBar trackBarThumbnailSize;

        #endregion

        #region ~~~ Internal fields ~~~

        /// <summary>
        /// The track bar range in steps; each step is ImageSizeFactor pixels, so steps 1 to 16 give
        /// image sizes of 32 to 512 pixels.
        /// </summary>
        internal const Int32 MinimumThumbnailSize = 1;
        internal const Int32 MaximumThumbnailSize = 16;

        const Int32 DefaultThumbnailSize = 4;
        const ImageBorderType DefaultBorderStyle = ImageBorderType.GlowShadow;
        const Int32 DefaultBorderThickness = 4;

        /// <summary>
        /// Pixels per track bar step; for example, the default of 4 steps becomes a 128-pixel image
        /// size.
        /// </summary>
        const Int32 ImageSizeFactor = 32;
        /// <summary>
        /// Extra pixels added on every side beyond the padding the border itself needs.
        /// </summary>
        const Int32 PaddingImage = 4;

        #endregion

        #region ~~~ Internal properties ~~~

        /// <summary>
        /// Gets or sets thumbnail size.
        /// </summary>
        internal Int32 CurrentThumbnailSize
        {
            get
            {
                return this.trackBarThumbnailSize.Value;
            }
            set
            {
                // Setting a value outside the track bar's Minimum..Maximum throws; a changed value
                // raises ValueChanged and therefore UpdateView, unless isUpdating is set.
                this.trackBarThumbnailSize.Value = value;
            }
        }

        /// <summary>
        /// Maps straight between combo box position and enum value, so the combo items must appear
        /// in the enum's numeric order.
        /// </summary>
        private ImageBorderType CurrentBorderStyle
        {
            get
            {
                return (ImageBorderType)this.comboBoxBorderStyle.SelectedIndex;
            }
            set
            {
                this.comboBoxBorderStyle.SelectedIndex = (Int32)value;
            }
        }

        private Int32 CurrentBorderThickness
        {
            get
            {
                // The decimal value is cast to Int32; with the box's default of no decimal places
                // it is already a whole number.
                return (Int32)this.numericUpDownBorderThickness.Value;
            }
            set
            {
                this.numericUpDownBorderThickness.Value = value;
            }
        }

        #endregion

        #region ~~~ Constructors ~~~

        /// <summary>
        /// Initializes a new instance of the <see cref="ThumbnailsOptionsControl" /> class.
        /// </summary>
        public ThumbnailsOptionsControl()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ThumbnailsOptionsControl" /> class.
        /// </summary>
        public ThumbnailsOptionsControl(BetterListView listView)
        {
            this.listView = listView;

            this.InitializeComponent();

            this.isUpdating = true;
            {
                this.trackBarThumbnailSize.Minimum = MinimumThumbnailSize;
                this.trackBarThumbnailSize.Maximum = MaximumThumbnailSize;

                this.comboBoxBorderStyle.BeginUpdate();
                // Enum.GetValues returns the values in numeric order, and each name except
                // CornersMask is added in that order; the combo index is later cast straight back
                // to the enum.
                foreach (ImageBorderType borderStyle in Enum.GetValues(typeof(ImageBorderType)))
                {
                    if (borderStyle == ImageBorderType.CornersMask)
                        continue;
                    this.comboBoxBorderStyle.Items.Add(borderStyle.ToString());
                }
                this.comboBoxBorderStyle.EndUpdate();

                this.numericUpDownBorderThickness.Minimum = 0;
                this.numericUpDownBorderThickness.Maximum = 16;

                // These assignments raise the controls' change events, which return early because
                // isUpdating is still true.
                this.CurrentThumbnailSize = DefaultThumbnailSize;
                this.CurrentBorderStyle = DefaultBorderStyle;
                this.CurrentBorderThickness = DefaultBorderThickness;
            }
            this.isUpdating = false;

            // A single UpdateView after the defaults are set pushes all three settings to the list
            // together.
            this.UpdateView();
        }

        #endregion

        #region ~~~ Event handlers ~~~

        /// <summary>
        /// All three handlers share this shape: they ignore events during setup and otherwise
        /// reapply every setting, not only the one that changed.
        /// </summary>
        void ComboBoxStyleOnSelectedIndexChanged(object sender, EventArgs eventArgs)
        {
            if (this.isUpdating)
                return;
            this.UpdateView();
        }

        void NumericUpDownThicknessOnValueChanged(object sender, EventArgs eventArgs)
        {
            if (this.isUpdating)
                return;
            this.UpdateView();
        }

        void TrackBarThumbnailSizeOnValueChanged(object sender, EventArgs eventArgs)
        {
            if (this.isUpdating)
                return;
            this.UpdateView();
        }

        #endregion

        #region ~~~ Private methods ~~~

        private void UpdateView()
        {
            this.listView.BeginUpdate();

            // For example, a track bar value of 4 gives 4 * 32 = 128, which becomes the one
            // sub-item image size.
            var size = this.CurrentThumbnailSize * ImageSizeFactor;
            this.listView.LayoutItemsCurrent.SubItemImageSizes = new BetterListViewImageSize[]
            {
                new BetterListViewImageSize(size)
            };

            // Takes the padding the border needs for the chosen style and thickness and grows it
            // by PaddingImage on every side; if the border needs 3 pixels on the left, the left
            // image padding is 7.
            var padding = Painter.GetBorderPadding(this.CurrentBorderStyle, this.CurrentBorderThickness);
            this.listView.LayoutItemsCurrent.ImagePadding = new Padding(padding.Left + PaddingImage, padding.Top + PaddingImage,
                padding.Right + PaddingImage, padding.Bottom + PaddingImage);

            this.listView.LayoutItemsCurrent.ImageBorderType = this.CurrentBorderStyle;
            this.listView.LayoutItemsCurrent.ImageBorderThickness = this.CurrentBorderThickness;

            this.listView.EndUpdate();
        }

        #endregion

        #region ~~~ Component designer ~~~

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components is disposed only on an explicit Dispose; the base call runs in both
            // cases.
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Lays out the inputs in a 160 by 192 column: the size label and track bar at the top,
        /// then the style label and combo box, then the thickness label and numeric box. The change
        /// handlers are wired here, so they already exist when the constructor sets ranges and
        /// defaults.
        /// </summary>
        private void InitializeComponent()
        {
            this.numericUpDownBorderThickness = new NumericUpDown();
            this.label3 = new Label();
            this.comboBoxBorderStyle = new ComboBox();
            this.label2 = new Label();
            this.label1 = new Label();
            this.trackBarThumbnailSize = new TrackBar();
            ((ISupportInitialize)this.numericUpDownBorderThickness).BeginInit();
            ((ISupportInitialize)this.trackBarThumbnailSize).BeginInit();
            this.SuspendLayout();
            // 
            // numericUpDownBorderThickness
            // 
            this.numericUpDownBorderThickness.Location = new Point(0, 168);
            this.numericUpDownBorderThickness.Name = "numericUpDownBorderThickness";
            this.numericUpDownBorderThickness.Size = new Size(64, 20);
            this.numericUpDownBorderThickness.TabIndex = 5;
            this.numericUpDownBorderThickness.ValueChanged += new EventHandler(this.NumericUpDownThicknessOnValueChanged);
            // 
            // label3
            // 
            this.label3.FlatStyle = FlatStyle.System;
            this.label3.Location = new Point(0, 144);
            this.label3.Name = "label3";
            this.label3.Size = new Size(160, 23);
            this.label3.TabIndex = 4;
            this.label3.Text = "Border thickness:";
            // 
            // comboBoxBorderStyle
            // 
            this.comboBoxBorderStyle.DropDownStyle = ComboBoxStyle.DropDownList;
            this.comboBoxBorderStyle.FlatStyle = FlatStyle.System;
            this.comboBoxBorderStyle.FormattingEnabled = true;
            this.comboBoxBorderStyle.Location = new Point(0, 104);
            this.comboBoxBorderStyle.Name = "comboBoxBorderStyle";
            this.comboBoxBorderStyle.Size = new Size(160, 21);
            this.comboBoxBorderStyle.TabIndex = 3;
            this.comboBoxBorderStyle.SelectedIndexChanged += new EventHandler(this.ComboBoxStyleOnSelectedIndexChanged);
            // 
            // label2
            // 
            this.label2.FlatStyle = FlatStyle.System;
            this.label2.Location = new Point(0, 80);
            this.label2.Name = "label2";
            this.label2.Size = new Size(160, 23);
            this.label2.TabIndex = 2;
            this.label2.Text = "Border style:";
            // 
            // label1
            // 
            this.label1.FlatStyle = FlatStyle.System;
            this.label1.Location = new Point(0, 0);
            this.label1.Name = "label1";
            this.label1.Size = new Size(160, 23);
            this.label1.TabIndex = 0;
            this.label1.Text = "Thumbnail size:";
            // 
            // trackBarThumbnailSize
            // 
            this.trackBarThumbnailSize.Location = new Point(0, 24);
            this.trackBarThumbnailSize.Name = "trackBarThumbnailSize";
            this.trackBarThumbnailSize.Size = new Size(160, 45);
            this.trackBarThumbnailSize.TabIndex = 1;
            this.trackBarThumbnailSize.TickStyle = TickStyle.Both;
            this.trackBarThumbnailSize.Value = 1;
            this.trackBarThumbnailSize.ValueChanged += new EventHandler(this.TrackBarThumbnailSizeOnValueChanged);
            // 
            // ThumbnailsOptionsControl
            // 
            this.AutoScaleDimensions = new SizeF(96F, 96F);
            this.AutoScaleMode = AutoScaleMode.Dpi;
            this.Controls.Add(this.trackBarThumbnailSize);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.numericUpDownBorderThickness);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.comboBoxBorderStyle);
            this.Name = "ThumbnailsOptionsControl";
            this.Size = new Size(160, 192);
            ((ISupportInitialize)this.numericUpDownBorderThickness).EndInit();
            ((ISupportInitialize)this.trackBarThumbnailSize).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
