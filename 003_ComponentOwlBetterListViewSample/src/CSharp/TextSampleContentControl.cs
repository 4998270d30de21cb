/*
 * Builds a BetterListView in details view that shows text rendering set for each sub-item. The
 * constructor fills three groups whose second column holds the same sample text drawn with
 * different trimming, wrapping and hotkey-prefix settings. Each row carries a tooltip explaining
 * its setting. InitializeComponent must run first because it creates the list and label that the
 * constructor then configures. All filling happens between BeginUpdate and EndUpdate, and the
 * ListView property exposes the finished list so a host can attach an options panel to it.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
    /// <summary>
    /// Represents the content of the sample.
    /// </summary>
    [ToolboxItem(false)]
    sealed internal class TextSampleContentControl : UserControl
    {
        /// <summary>
        /// Long enough to overflow the 128-pixel Sample Text column, so every trimming mode in the
        /// first group has text to cut.
        /// </summary>
        static private readonly string SubItemTextTrimming = "Mysterious elephant went to the market saying: \"I'm hungry. Give me some bread.\"";
        /// <summary>
        /// A backslash-separated path, used only for the EllipsisPath row, which according to its
        /// tooltip keeps the file name and the start of the path.
        /// </summary>
        static private readonly string SubItemTextPathTrimming = "h:\\Documents\\Manuals\\Some Guidebook\\guide.pdf";
        /// <summary>
        /// Contains an explicit Environment.NewLine between its two sentences, so the wrapping rows
        /// show a hard break alongside each line's own wrapping or trimming.
        /// </summary>
        static private readonly string SubItemTextWrapping = string.Format("First line of the multi-line item.{0}Second line of the multi-line item.", System.Environment.NewLine);
        /// <summary>
        /// Shared tooltip prefix; it ends with a newline so each row's own explanation starts on
        /// the following line.
        /// </summary>
        static private readonly string ItemToolTipText = "See the example in second column:" + System.Environment.NewLine;

        private IContainer components;
        private BetterListView listView;
        private Label label1;

        /// <summary>
        /// Initializes a new instance of the <see cref="TextSampleContentControl" /> class.
        /// </summary>
        public TextSampleContentControl()
        {
            this.InitializeComponent();

            // Batches all column, group and item changes below; the EndUpdate at the end of the
            // constructor must pair with this call.
            this.listView.BeginUpdate();

            // Prepare columns
            var columns = this.listView.Columns;
            columns.AddRange(new BetterListViewColumnHeader[]
            {
                // Mock column to align text
                new BetterListViewColumnHeader
                {
                    // An empty header and a width of 280 leave room for the labels naming each
                    // mode, while the 128-wide second column stays narrow enough for the sample
                    // text to overflow.
                    Text = string.Empty,
                    Style = BetterListViewColumnHeaderStyle.Nominal,
                    Width = 280,
                },
                new BetterListViewColumnHeader
                {
                    Text = "Sample Text",
                    Style = BetterListViewColumnHeaderStyle.Nominal,
                    Width = 128
                },
                new BetterListViewColumnHeader
                {
                    Text = "Text broken in multiple lines",
                    Style = BetterListViewColumnHeaderStyle.Nominal,
                    TextTrimming = TextTrimming.EllipsisWord,
                    Width = 96
                }
            });

            // Add first group with trimming methods
            var groupTrimming = new BetterListViewGroup("Text trimming methods");
            var itemsTrimming = groupTrimming.Items;
            // The SubItems[1] settings below index into this collection by position, so the row
            // order here must stay in step with them: index 0 is None, and so on through index 5,
            // EllipsisPath.
            itemsTrimming.AddRange(new[]
            {
                new BetterListViewItem(new[] { "None", SubItemTextTrimming }),
                new BetterListViewItem(new[] { "TrimCharacter", SubItemTextTrimming }),
                new BetterListViewItem(new[] { "TrimWord", SubItemTextTrimming }),
                new BetterListViewItem(new[] { "EllipsisCharacter", SubItemTextTrimming }),
                new BetterListViewItem(new[] { "EllipsisWord", SubItemTextTrimming }),
                new BetterListViewItem(new[] { "EllipsisPath", SubItemTextPathTrimming })
            });
            itemsTrimming[0].SubItems[1].TextTrimming = TextTrimming.None;
            itemsTrimming[1].SubItems[1].TextTrimming = TextTrimming.TrimCharacter;
            itemsTrimming[2].SubItems[1].TextTrimming = TextTrimming.TrimWord;
            itemsTrimming[3].SubItems[1].TextTrimming = TextTrimming.EllipsisCharacter;
            itemsTrimming[4].SubItems[1].TextTrimming = TextTrimming.EllipsisWord;
            itemsTrimming[5].SubItems[1].TextTrimming = TextTrimming.EllipsisPath;
            // Each tooltip is attached at the Center location and begins with ItemToolTipText; for
            // example, row 3 shows the prefix line and then the EllipsisCharacter explanation on
            // two more lines.
            itemsTrimming[0].ToolTips.Add(new BetterListViewToolTipInfo(BetterListViewToolTipLocation.Center,
                (ItemToolTipText + "Text is not trimmed at all, only clipped by the bounding region.")));
            itemsTrimming[1].ToolTips.Add(new BetterListViewToolTipInfo( BetterListViewToolTipLocation.Center,
                (ItemToolTipText + "Text is trimmed to whole characters.")));
            itemsTrimming[2].ToolTips.Add(new BetterListViewToolTipInfo( BetterListViewToolTipLocation.Center,
                (ItemToolTipText + "Text is trimmed to whole words.")));
            itemsTrimming[3].ToolTips.Add(new BetterListViewToolTipInfo( BetterListViewToolTipLocation.Center,
                (ItemToolTipText + "Text is trimmed to whole characters." + System.Environment.NewLine +
                "An ellipsis is added at the end of the text.")));
            itemsTrimming[4].ToolTips.Add(new BetterListViewToolTipInfo( BetterListViewToolTipLocation.Center,
                (ItemToolTipText + "Text is trimmed to whole words." + System.Environment.NewLine +
                "An ellipsis is added at the end of the text.")));
            itemsTrimming[5].ToolTips.Add(new BetterListViewToolTipInfo( BetterListViewToolTipLocation.Center, 
                (ItemToolTipText + "Text is trimmed with respect to a path representation." + System.Environment.NewLine +
                "The file name and beginning of the path is preserved." + System.Environment.NewLine + 
                "An ellipsis is added in the middle of the text.")));

            // Add second group with wrapping methods
            var groupWrapping = new BetterListViewGroup("Text wrapping methods");
            var itemsWrapping = groupWrapping.Items;
            itemsWrapping.AddRange(new[]
            {
                new BetterListViewItem(new[] { "None", SubItemTextWrapping }),
                new BetterListViewItem(new[] { "Layout", SubItemTextWrapping }),
            });
            // Both wrapping rows cap the cell at four lines and differ only in TextWrapping, so
            // any difference on screen comes from that one property.
            itemsWrapping[0].SubItems[1].MaximumTextLines = 4;
            itemsWrapping[0].SubItems[1].TextWrapping = BetterListViewTextWrapping.None;
            itemsWrapping[1].SubItems[1].MaximumTextLines = 4;
            itemsWrapping[1].SubItems[1].TextWrapping = BetterListViewTextWrapping.Layout;
            itemsWrapping[0].ToolTips.Add(new BetterListViewToolTipInfo( BetterListViewToolTipLocation.Center, 
                (ItemToolTipText + "Text wraping is turned off." + System.Environment.NewLine +
                "Each line is trimmed separately, but never wrapped." + System.Environment.NewLine +
                "No new lines are created.")));
            itemsWrapping[1].ToolTips.Add(new BetterListViewToolTipInfo( BetterListViewToolTipLocation.Center, 
                (ItemToolTipText + "Text wraping is turned on." + System.Environment.NewLine +
                "Each line can be wrapped to create new lines." + System.Environment.NewLine +
                "Custom newlines are preserved.")));

            // Add third group with display hotkeys property
            var groupHotkey = new BetterListViewGroup("Hotkey prefix display");
            var itemsHotkey = groupHotkey.Items;
            itemsHotkey.AddRange(new[]
            {
                new BetterListViewItem(new[] { "HotkeyPrefix == false", "&Text" }),
                new BetterListViewItem(new[] { "HotkeyPrefix == true", "&Text" }),
            });
            // Both rows show "&Text"; only the HotkeyPrefix flag differs, so the two renderings of
            // the ampersand can be compared side by side.
            itemsHotkey[0].SubItems[1].HotkeyPrefix = false;
            itemsHotkey[1].SubItems[1].HotkeyPrefix = true;

            // Add groups
            this.listView.Groups.AddRange(new [] { groupTrimming, groupWrapping, groupHotkey });

            // Add alternate row colors
            var color = Color.FromArgb(32, Color.DarkGray);
            foreach (BetterListViewItem item in listView.Items)
            {
                // Items with an odd Index (1, 3, 5 and so on) get DarkGray at alpha 32 of 255,
                // which gives striped rows; items with an even index keep the default background.
                if ((item.Index & 1) == 1)
                    item.BackColor = color;
            }

            // Add tooltip for the third column
            this.listView.Columns[2].ToolTips.Add(new BetterListViewToolTipInfo( BetterListViewToolTipLocation.Center,
                "Text in this column is allowed to break on maximum of four lines."));

            // Setup view
            this.listView.FullRowSelect = true;
            // Allows up to four text lines in the column layout, the limit that the third column's
            // tooltip names.
            this.listView.LayoutColumns.MaximumTextLines = 4;
            this.listView.ShowGroupExpandButtons = false;
            this.listView.ShowGroups = true;
            // The three tooltip switches are turned on together so that the item and column
            // tooltips added above can be shown.
            this.listView.ShowToolTips = true;
            this.listView.ShowToolTipsColumns = true;
            this.listView.ShowToolTipsSubItems = true;
            // Details view is the view that shows the columns and the column-based text settings
            // this sample depends on.
            this.listView.View = BetterListViewView.Details;

            // Closes the BeginUpdate batch, so the list refreshes with all settings applied.
            this.listView.EndUpdate();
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
            // components is disposed only on an explicit Dispose (disposing true); the base call
            // runs in both cases.
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the list and the caption label. The list is 432 by 256 and anchored on all
        /// sides, so it stretches with the control. The label sits 8 pixels below it at y 264,
        /// anchored bottom-left, so it stays at the bottom edge. BeginInit/EndInit and
        /// SuspendLayout/ResumeLayout bracket the setup so layout runs once after all properties
        /// are set.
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
            this.listView.Size = new Size(432, 256);
            this.listView.TabIndex = 0;
            // 
            // label1
            // 
            this.label1.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.label1.FlatStyle = FlatStyle.System;
            this.label1.Location = new Point(0, 264);
            this.label1.Name = "label1";
            this.label1.Size = new Size(432, 54);
            this.label1.TabIndex = 1;
            this.label1.Text = "Each item has exactly the same text in the \"Sample Text\" column,\r\nbut each is trimmed differently (as indicated in the first column).\r\nBetter ListView has excellent text-rendering capabilities.";
            // 
            // TextSampleContentControl
            // 
            this.AutoScaleDimensions = new SizeF(96F, 96F);
            this.AutoScaleMode = AutoScaleMode.Dpi;
            this.Controls.Add(this.label1);
            this.Controls.Add(this.listView);
            this.Name = "TextSampleContentControl";
            this.Size = new Size(432, 320);
            ((ISupportInitialize)this.listView).EndInit();
            this.ResumeLayout(false);
        }
    }
}
