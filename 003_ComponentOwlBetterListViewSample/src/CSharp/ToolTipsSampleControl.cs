/*
 * Builds a details-view list that shows tooltips on each part of the control: two column headers,
 * one group, two top-level items, a child item and sub-items, and a default tooltip for the client
 * area. Images come from embedded resources, and all setup runs between BeginUpdate and EndUpdate.
 * Afterwards, DrawItem outlines a 16-pixel square on the item at index 1. DrawToolTip paints
 * owner-drawn tooltips with centred italic text, and PopupToolTip has an empty handler.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Reflection; // For Assembly
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp {
    /// <summary>How to use ToolTips on BetterListView.</summary>
    [SampleControl("Tooltips", "Main features", "How to display tooltips on every part of the control.", SampleOptions.ShowIcons)]
    [ToolboxItem(false)]
    internal sealed class ToolTipsSampleControl : SampleControl {
        #region - Constants -

        /// <summary>
        /// GetManifestResourceStream returns null for a name it does not know, so these strings
        /// must match the embedded resource names exactly, namespace prefix included.
        /// </summary>
        private const string PathImageColumnHeader="ComponentOwl.BetterListView.Samples.CSharp.Samples.ToolTipsSample.Resources.icon-columnheader.png";
        private const string PathImageGroup="ComponentOwl.BetterListView.Samples.CSharp.Samples.ToolTipsSample.Resources.icon-group.png";
        private const string PathImageItem="ComponentOwl.BetterListView.Samples.CSharp.Samples.ToolTipsSample.Resources.icon-item.png";
        private const string PathImageSubItem="ComponentOwl.BetterListView.Samples.CSharp.Samples.ToolTipsSample.Resources.icon-subitem.png";

        #endregion

        #region - Constructors (Public) -

        public ToolTipsSampleControl() : base(640, 512, false) {
            // Initialize BetterListView.
            var betterListView=new BetterListView();
            // This pairs with EndUpdate at the end of setup, so the many column, group, item and
            // property changes are batched into one update.
            betterListView.BeginUpdate();

            // Get icons from resource files.
            Assembly executingAssembly=Assembly.GetExecutingAssembly();
            // Image.FromStream keeps reading from its stream, so the stream has to stay open for
            // as long as the image is in use.
            Image imageColumnHeader=Image.FromStream(executingAssembly.GetManifestResourceStream(PathImageColumnHeader));
            Image imageGroup=Image.FromStream(executingAssembly.GetManifestResourceStream(PathImageGroup));
            Image imageItem=Image.FromStream(executingAssembly.GetManifestResourceStream(PathImageItem));
            Image imageSubItem=Image.FromStream(executingAssembly.GetManifestResourceStream(PathImageSubItem));

            // Insert sample columns.
            var columnHeader1=new BetterListViewColumnHeader("This column header has ToolTips on both border and sort glyph.", 360) {
                Image=imageColumnHeader,
                Style=BetterListViewColumnHeaderStyle.Sortable,
                TextTrimming=TextTrimming.EllipsisCharacter
            };
            // This header is 192 pixels wide, next to 360 for the first, so the first header's
            // long text is trimmed with an ellipsis or wrapped.
            var columnHeader2=new BetterListViewColumnHeader("Second Column Header", 192) {
                Image=imageColumnHeader,
                Style=BetterListViewColumnHeaderStyle.Sortable,
                TextTrimming=TextTrimming.EllipsisCharacter
            };
            // Adding order sets column order: the long, sortable header comes first and the second
            // header holds sub-item content.
            betterListView.Columns.Add(columnHeader1);
            betterListView.Columns.Add(columnHeader2);

            // Insert sample group.
            var group1=new BetterListViewGroup("This group has ToolTips on expand button, image and text") {
                Image=imageGroup
            };
            betterListView.Groups.Add(group1);

            // Insert sample items.
            var item1=new BetterListViewItem("This item has ToolTips on expand button, image, and sub-items") {
                CheckBoxAppearance=BetterListViewCheckBoxAppearance.CheckBox,
                Image=imageItem,
                TextTrimming=TextTrimming.EllipsisCharacter
            };
            var item2=new BetterListViewItem("This child item has ToolTips on check box and text") {
                Image=imageItem,
                TextTrimming=TextTrimming.EllipsisCharacter
            };
            // Because item2 is a child, item1 gets the expand button that its ExpandButton tooltip
            // needs.
            item1.ChildItems.Add(item2);
            var item1SubItem=new BetterListViewSubItem("Sub-item with ToolTips") {
                Image=imageSubItem
            };
            item1.SubItems.Add(item1SubItem);
            var item4=new BetterListViewItem("This item has a custom ToolTip in user-defined location (16 pixel square at the top left corner of this item") {
                CheckBoxAppearance=BetterListViewCheckBoxAppearance.CheckBox,
                Image=imageItem,
                TextTrimming=TextTrimming.EllipsisCharacter
            };
            var item4SubItem=new BetterListViewSubItem("Owner-drawn ToolTip is here.") {
                Image=imageSubItem
            };
            item4.SubItems.Add(item4SubItem);
            // item1 is added first and item4 second, so item4 has index 1, the index the DrawItem
            // handler outlines.
            betterListView.Items.Add(item1);
            betterListView.Items.Add(item4);
            // Items join the group only after they are already in the list's Items collection.
            betterListView.Groups[0].Items.AddRange(new[] { item1, item4 });

            // ** ToolTips **
            // Column headers ToolTips.
            columnHeader1.ToolTips.Add(new BetterListViewToolTipInfo(BetterListViewToolTipLocation.Image, "column header image"));
            columnHeader1.ToolTips.Add(new BetterListViewToolTipInfo(BetterListViewToolTipLocation.Text, "column header text"));
            // Border and SortGlyph tooltips are set on columnHeader1 only, which is styled
            // Sortable; columnHeader2 gets no tooltips.
            columnHeader1.ToolTips.Add(new BetterListViewToolTipInfo(BetterListViewToolTipLocation.Border, "column header border"));
            columnHeader1.ToolTips.Add(new BetterListViewToolTipInfo(BetterListViewToolTipLocation.SortGlyph, "column header sort glyph"));
            // Group ToolTips.
            group1.ToolTips.Add(new BetterListViewToolTipInfo(BetterListViewToolTipLocation.ExpandButton, "group expand button"));
            group1.ToolTips.Add(new BetterListViewToolTipInfo(BetterListViewToolTipLocation.Image, "group image"));
            group1.ToolTips.Add(new BetterListViewToolTipInfo(BetterListViewToolTipLocation.Text, "group text"));
            // Item ToolTips.
            item1.ToolTips.Add(new BetterListViewToolTipInfo(BetterListViewToolTipLocation.ExpandButton, "item expand button"));
            item1.ToolTips.Add(new BetterListViewToolTipInfo(BetterListViewToolTipLocation.Image, "item image"));
            item2.ToolTips.Add(new BetterListViewToolTipInfo(BetterListViewToolTipLocation.CheckBox, "child item check box"));
            item2.ToolTips.Add(new BetterListViewToolTipInfo(BetterListViewToolTipLocation.Text, "child item text"));
            // Sub-item ToolTips.
            item1SubItem.ToolTips.Add(new BetterListViewToolTipInfo(BetterListViewToolTipLocation.Image, "sub-item image"));
            item1SubItem.ToolTips.Add(new BetterListViewToolTipInfo(BetterListViewToolTipLocation.Text, "sub-item text"));
            // Item ToolTip.
            var item4ToolTip=new BetterListViewToolTipInfo(BetterListViewToolTipLocation.Custom, "Owner-drawn ToolTip text.") {
                ToolTipOwnerDraw=true
            };
            // ToolTipOwnerDraw makes this tooltip's painting go through the DrawToolTip handler
            // registered below, not the default rendering.
            item4SubItem.ToolTips.Add(item4ToolTip);
            // This 16×16 rectangle at (0,0) is the same size as the square that
            // BetterListViewOnDrawItem outlines on item4, so the hover area is visible.
            item4.ToolTips.Add(new BetterListViewToolTipInfo(new Rectangle(0, 0, 16, 16), "ToolTip on custom location"));
            // Default ToolTips.
            betterListView.ToolTipInfo="Simple tooltip";
            // This assignment replaces the plain string set on the line before, so only this
            // customized tooltip info applies to the client area.
            betterListView.ToolTipInfo=new BetterListViewToolTipInfo(BetterListViewToolTipLocation.Custom, "Customized ToolTip on client area." + Environment.NewLine + "Such customized ToolTips can be used anywhere else.",
                false, Color.DarkGreen, Color.LightCoral, true, false, false, ToolTipIcon.Info, "Title");

            // Customize view properties.
            betterListView.CheckBoxes=BetterListViewCheckBoxes.TwoState;
            // Column header text may wrap to four lines and item text in details columns to two.
            betterListView.LayoutColumns.MaximumTextLines=4;
            betterListView.LayoutItemsDetailsColumns.MaximumTextLines=2;
            betterListView.ShowGroups=true;
            // The master switch enables tooltips, and the next three turn on column, group and
            // sub-item tooltips separately.
            betterListView.ShowToolTips=true;
            betterListView.ShowToolTipsColumns=true;
            betterListView.ShowToolTipsGroups=true;
            betterListView.ShowToolTipsSubItems=true;
            // In Details view, columns and sub-items are shown, and many of the tooltips above are
            // attached to them.
            betterListView.View=BetterListViewView.Details;
            betterListView.EndUpdate();

            // Register events.
            betterListView.DrawItem+=BetterListViewOnDrawItem;
            // This handler runs for owner-drawn tooltips such as item4's sub-item tooltip.
            betterListView.DrawToolTip+=BetterListViewOnDrawToolTip;
            betterListView.PopupToolTip+=BetterListViewOnPopupToolTip;

            // Only the list view is passed; the content and options arguments are null.
            SetControls(betterListView, null, null);
        }

        #endregion

        #region - Events (Private) -

        private void BetterListViewOnDrawItem(object obj, BetterListViewDrawItemEventArgs eventArgs) {
            // Every item except the one at index 1 (item4) returns early and is drawn normally.
            if(eventArgs.Item.Index!=1) return;
            // An alpha of 64 out of 255 makes the outline about one quarter opaque gray.
            var pen=new Pen(Color.FromArgb(64, Color.Gray));
            // The square starts at the item's inner bounds and uses the same 16×16 size as item4's
            // custom tooltip rectangle.
            eventArgs.Graphics.DrawRectangle(pen, new Rectangle(eventArgs.ItemBounds.BoundsInner.Location, new Size(16, 16)));
            pen.Dispose();
        }

        private void BetterListViewOnDrawToolTip(object obj, DrawToolTipEventArgs drawToolTipEventArgs) {
            // Clear fills the whole tooltip surface with one colour before the text is drawn.
            drawToolTipEventArgs.Graphics.Clear(Color.OliveDrab);
            var font=new Font(drawToolTipEventArgs.Font, FontStyle.Italic);
            // Size.Ceiling rounds the measured SizeF up to whole pixels; for example, bounds 200
            // wide and text 120 wide place the text at Left+40, and the same centring applies
            // vertically.
            Size textSize=Size.Ceiling(drawToolTipEventArgs.Graphics.MeasureString(drawToolTipEventArgs.ToolTipText, font));
            drawToolTipEventArgs.Graphics.DrawString(drawToolTipEventArgs.ToolTipText, font, Brushes.GhostWhite, drawToolTipEventArgs.Bounds.Left+(drawToolTipEventArgs.Bounds.Width-textSize.Width)*0.5f, drawToolTipEventArgs.Bounds.Top+(drawToolTipEventArgs.Bounds.Height-textSize.Height)*0.5f);
            font.Dispose();
            // The border is drawn last, so the Clear above does not paint over it.
            drawToolTipEventArgs.DrawBorder();
        }

        /// <summary>This example doesn't implement PopupToolTip.</summary>
        private void BetterListViewOnPopupToolTip(object obj, PopupEventArgs popupEventArgs) {}

        #endregion
    }
}
