/*
 * Fills a BetterListView with three groups of photos loaded from embedded resources and shows them
 * in thumbnail view. InitializeComponent creates the list and caption first. At design time the
 * constructor stops there, so no resource images are loaded inside the designer. Items are first
 * appended to the list and then assigned to groups by position, and the ListView property hands
 * the finished list to the host sample.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
    /// <summary>
    /// Represents the content of the sample.
    /// </summary>
    [ToolboxItem(false)]
    sealed internal class ThumbnailsSampleContentControl : UserControl
    {
        /// <summary>
        /// Prefix of the manifest resource names; GetResourceImage appends a file name such as
        /// "ireland1.jpg" to form the full name.
        /// </summary>
        private const String PathResourcesBase =
             "ComponentOwl.BetterListView.Samples.CSharp.Samples.ThumbnailsSample.Resources.";

        private IContainer components;
        private BetterListView listView;
        private Label label1;

        /// <summary>
        /// Initializes a new instance of the <see cref="ThumbnailsSampleContentControl" /> class.
        /// </summary>
        public ThumbnailsSampleContentControl()
        {
            this.InitializeComponent();

            // Following check prevent from misbehavior in Visual Studio design mode
            if (LicenseManager.UsageMode == LicenseUsageMode.Designtime)
                return;

            // Batches the group, item and view changes below until the matching EndUpdate.
            this.listView.BeginUpdate();

            // Add some groups, items and images
            this.listView.Groups.AddRange(new[]
            {
                new BetterListViewGroup("Trip to Ireland"),
                new BetterListViewGroup("Belfast 2010"),
                new BetterListViewGroup("On The Walk"),
            });
            // One image instance is loaded and shared as the icon for all three groups.
            var groupIcon = GetResourceImage("icon-group.png");
            foreach (BetterListViewGroup group in this.listView.Groups)
                group.Image = groupIcon;
            // Each group's items are built as a separate collection so the same items can be added
            // to the list and then to their group.
            var itemsIreland = new BetterListViewItemCollection(new List<BetterListViewItem>()
            {
                new BetterListViewItem(GetResourceImage("ireland1.jpg"), "Galway Church"),
                new BetterListViewItem(GetResourceImage("ireland2.jpg"), "Inishmore"),
                new BetterListViewItem(GetResourceImage("ireland3.jpg"), "View from Boat"),
                new BetterListViewItem(GetResourceImage("ireland4.jpg"), "Dooley"),
                new BetterListViewItem(GetResourceImage("ireland5.jpg"), "Grass"),
                new BetterListViewItem(GetResourceImage("ireland6.jpg"), "Carauntoohill"),
                new BetterListViewItem(GetResourceImage("ireland7.jpg"), "Horses"),
                new BetterListViewItem(GetResourceImage("ireland8.jpg"), "Tower"),
            });
            var itemsBelfast = new BetterListViewItemCollection(new List<BetterListViewItem>()
            {
                new BetterListViewItem(GetResourceImage("belfast1.jpg"), "Palm House 1"),
                new BetterListViewItem(GetResourceImage("belfast2.jpg"), "Gardens 2"),
                new BetterListViewItem(GetResourceImage("belfast3.jpg"), "Entries"),
                new BetterListViewItem(GetResourceImage("belfast4.jpg"), "Gardens 1"),
                new BetterListViewItem(GetResourceImage("belfast5.jpg"), "Palm House 2"),
            });
            var itemsWalk = new BetterListViewItemCollection(new List<BetterListViewItem>()
            {
                new BetterListViewItem(GetResourceImage("walk1.jpg"), "walk-01"),
                new BetterListViewItem(GetResourceImage("walk2.jpg"), "walk-02"),
                new BetterListViewItem(GetResourceImage("walk3.jpg"), "walk-03"),
                new BetterListViewItem(GetResourceImage("walk4.jpg"), "walk-04"),
                new BetterListViewItem(GetResourceImage("walk5.jpg"), "walk-05"),
                new BetterListViewItem(GetResourceImage("walk6.jpg"), "walk-06"),
            });
            // Items enter the list in Ireland, Belfast and walk order; the group assignments that
            // follow rely on Groups[0..2] keeping the order of the AddRange above.
            this.listView.Items.AddRange(itemsIreland);
            this.listView.Items.AddRange(itemsBelfast);
            this.listView.Items.AddRange(itemsWalk);
            this.listView.Groups[0].Items.AddRange(itemsIreland);
            this.listView.Groups[1].Items.AddRange(itemsBelfast);
            this.listView.Groups[2].Items.AddRange(itemsWalk);

            // Setup view
            this.listView.Font = WinFormsUtils.CreateFont(10);
            this.listView.LayoutItemsThumbnails.AutoSizeImages = false;
            this.listView.ShowGroups = true;
            // Thumbnails view is set last, after the items, grouping and font are in place, all
            // still inside the update batch.
            this.listView.View = BetterListViewView.Thumbnails;

            this.listView.EndUpdate();
        }

        /// <summary>
        /// Looks up the resource by its full manifest name in the executing assembly.
        /// GetManifestResourceStream returns null when no resource has that name, so a misspelled
        /// file name fails at Image.FromStream. The stream is left open because a GDI+ image read
        /// from a stream needs that stream for the image's lifetime.
        /// </summary>
        private static Image GetResourceImage(String filename)
        {
            var stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(PathResourcesBase + filename);
            return Image.FromStream(stream);
        }

        /// <summary>
        /// Gets BetterListView instance.
        /// </summary>
        public BetterListView ListView { get { return this.listView; } }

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
        /// Sets up a 256 by 256 list anchored on all sides and the hint label 8 pixels below it,
        /// anchored bottom-left, inside a 256 by 288 control; layout stays suspended until all
        /// properties are set.
        /// </summary>
        private void InitializeComponent()
        {
            this.listView = new BetterListView();
            this.label1 = new Label();
            ((ISupportInitialize)this.listView).BeginInit();
            this.SuspendLayout();
            // 
            // listView
            // 
            this.listView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.listView.Location = new Point(0, 0);
            this.listView.Name = "listView";
            this.listView.Size = new Size(256, 256);
            this.listView.TabIndex = 0;
            // 
            // label1
            // 
            this.label1.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.label1.FlatStyle = FlatStyle.System;
            this.label1.Location = new Point(0, 264);
            this.label1.Name = "label1";
            this.label1.Size = new Size(256, 23);
            this.label1.TabIndex = 1;
            this.label1.Text = "Use Control+Wheel to scale thumbnails";
            // 
            // ThumbnailsSampleContentControl
            // 
            this.AutoScaleDimensions = new SizeF(96F, 96F);
            this.AutoScaleMode = AutoScaleMode.Dpi;
            this.Controls.Add(this.label1);
            this.Controls.Add(this.listView);
            this.Name = "ThumbnailsSampleContentControl";
            this.Size = new Size(256, 288);
            ((ISupportInitialize)this.listView).EndInit();
            this.ResumeLayout(false);
        }
    }
}
