using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using ComponentOwl.BetterListView;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp {

	[SampleControl("Owner Drawing", "Other features", "Custom drawing on every part of the control or adjusting existing drawing.")]
	[ToolboxItem(false)]
	sealed class OwnerDrawSampleControl : SampleControl {

		public OwnerDrawSampleControl() : base(640, 512, false) {

			var listView = new OwnerDrawBetterListView();
			listView.BeginUpdate();
			listView.Columns.AddRange(new BetterListViewColumnHeader[] { new BetterListViewColumnHeader("Normal column header", 256), new BetterListViewColumnHeader("Owner-drawn column header", 256) });
			listView.Columns[1].AlignHorizontal = TextAlignmentHorizontal.Center;
			listView.Groups.AddRange(new BetterListViewGroup[] { new BetterListViewGroup("Normal group"), new BetterListViewGroup("Owner-drawn group") });
			listView.Items.AddRange(new BetterListViewItem[] { new BetterListViewItem("Normal item"), new BetterListViewItem("Owner-drawn item (overlay image)"), new BetterListViewItem("Owner-drawn item (custom text)"), new BetterListViewItem("Owner-drawn item (custom background)") });
			// Group 0 gets items 0 and 1, group 1 gets items 2 and 3. The drawing overrides pick
			// items by Index 1 to 3 and the group by Index 1, so this order has to match them.
			listView.Groups[0].Items.AddRange(new BetterListViewItem[] { listView.Items[0], listView.Items[1] });
			listView.Groups[1].Items.AddRange(new BetterListViewItem[] { listView.Items[2], listView.Items[3] });
			listView.ColumnsDisplayMode = BetterListViewColumnHeaderDisplayMode.Automatic;
			// The 32-pixel header and item heights leave room for the enlarged outline text and
			// the custom graphics.
			listView.LayoutColumns.MinimumTextHeight = 32;
			listView.LayoutItemsSmallIcon.ItemWidth = 256;
			listView.LayoutItemsSmallIcon.ItemHeight = 32;
			listView.ShowGroups = true;
			listView.View = BetterListViewView.SmallIcon;
			listView.EndUpdate();
			SetControls(listView);
		}

	}

	// Handles control's owner drawing:
	//  - Background: hatched pattern with a gradient, and a centered image drawn over the control.
	//  - Column headers: the second one gets a gradient background.
	//  - Second group: custom expand button, selection gradient and dotted separator are drawn.
	//  - Second item: overlay images are drawn.
	//  - Third item: text is drawn as an outline instead of by the control.
	//  - Fourth item: gradient background is drawn.
	[ToolboxItem(false)]
	sealed class OwnerDrawBetterListView : BetterListView {

		// Custom background image, related icons and helpers:
		private const string PathIconBackground = "ComponentOwl.BetterListView.Samples.CSharp.Samples.OwnerDrawSample.Resources.icon-background.png";
		private const string PathIconItem = "ComponentOwl.BetterListView.Samples.CSharp.Samples.OwnerDrawSample.Resources.icon-item.png";
		private const string PathIconExpando = "ComponentOwl.BetterListView.Samples.CSharp.Samples.OwnerDrawSample.Resources.icon-expando.png";
		/// <summary>
		/// The background image is always scaled into a 320 by 320 square, whatever its source
		/// size.
		/// </summary>
		private const int SizeImageBackground = 320;
		/// <summary>
		/// AddStrip cuts the expando strip into 16-pixel frames. Indices 0 to 3 are used later, so
		/// the strip must hold at least four frames.
		/// </summary>
		private const int SizeExpandButton = 16;
		private const int SpacingSeparator = 8;
		readonly Image imageBackground, imageItem;
		readonly ImageList imageListExpando;

		// Initialization.
		public OwnerDrawBetterListView() {
			var assembly = System.Reflection.Assembly.GetExecutingAssembly();
			// The resource names must match the embedded names exactly. GetManifestResourceStream
			// returns null for an unknown name, and then construction fails.
			this.imageBackground = Image.FromStream(assembly.GetManifestResourceStream(PathIconBackground));
			this.imageItem = Image.FromStream(assembly.GetManifestResourceStream(PathIconItem));
			this.imageListExpando = new ImageList() { ColorDepth = ColorDepth.Depth32Bit, ImageSize = new Size(SizeExpandButton, SizeExpandButton) };
			this.imageListExpando.Images.AddStrip(Image.FromStream(assembly.GetManifestResourceStream(PathIconExpando)));
		}

		// Draws custom background image.
		protected override void DrawingRedrawCore(Graphics graphics) {
			// The base draws first, so the image ends up on top of the default graphics.
			base.DrawingRedrawCore(graphics);
			var invalidationRegion = this.InvalidationInfo.Region;
			// An empty invalidation region means the whole inner client area is repainted.
			if (invalidationRegion.IsEmpty) invalidationRegion = this.ClientRectangleInner;
			graphics.SetClip(invalidationRegion);
			// Centered by halving the free space. With width 640 the left edge is (640 - 320) >> 1
			// = 160. A client smaller than 320 gives a negative offset, and the clip cuts the
			// image.
			graphics.DrawImage(this.imageBackground, new Rectangle((this.ClientSize.Width - SizeImageBackground) >> 1, (this.ClientSize.Height - SizeImageBackground) >> 1, SizeImageBackground, SizeImageBackground), 0, 0, this.imageBackground.Width, this.imageBackground.Height, GraphicsUnit.Pixel);
			graphics.ResetClip();
		}

		// Draws complex background.
		protected override void OnDrawBackground(BetterListViewDrawBackgroundEventArgs eventArgs) {
			Brush backgroundBrush = new HatchBrush(HatchStyle.Weave, Color.Gray, SystemColors.Window);
			eventArgs.Graphics.FillRectangle(backgroundBrush, eventArgs.BackgroundBounds);
			backgroundBrush.Dispose();
			// The opaque-to-half-transparent window colour at 45 degrees fades the hatch out
			// toward one corner.
			backgroundBrush = new LinearGradientBrush(eventArgs.BackgroundBounds, SystemColors.Window, Color.FromArgb(128, SystemColors.Window), 45F);
			eventArgs.Graphics.FillRectangle(backgroundBrush, eventArgs.BackgroundBounds);
			backgroundBrush.Dispose();
		}

		// Handles owner drawing of the column headers.
		protected override void OnDrawColumnHeader(BetterListViewDrawColumnHeaderEventArgs eventArgs) {

			// Draw default graphics.
			base.OnDrawColumnHeader(eventArgs);

			// Draw gradient background on the second column header.
			if (eventArgs.ColumnHeader.Index == 1 && eventArgs.ColumnHeader.Visible) {
				Brush backgroundBrush;
				// LinearGradientBrush throws for a rectangle with zero width or height, so hidden
				// or collapsed headers are skipped.
				if (eventArgs.ColumnHeaderBounds.BoundsOuter.Width > 0)
					if (eventArgs.ColumnHeaderBounds.BoundsOuter.Height > 0) {
						backgroundBrush = new LinearGradientBrush(eventArgs.ColumnHeaderBounds.BoundsOuter, Color.FromArgb(64, Color.Green), Color.Transparent, LinearGradientMode.Vertical);
						eventArgs.Graphics.FillRectangle(backgroundBrush, eventArgs.ColumnHeaderBounds.BoundsOuter);
						backgroundBrush.Dispose();
					}
			}
		}

		// Handles owner drawing of the group headers.
		protected override void OnDrawGroup(BetterListViewDrawGroupEventArgs eventArgs) {

			// Skip default graphics.
			var secondGroup = (eventArgs.Group.Index == 1);
			// These flags must be set before the base call so the base skips the default button
			// and separator. The custom ones below replace them.
			if (secondGroup) {
				eventArgs.DrawExpandButton = false;
				eventArgs.DrawSeparator = false;
			}
			base.OnDrawGroup(eventArgs);

			// Modify the second group header only.
			if (eventArgs.Group.Index == 1) {

				// Allow smooth bilinear filter, useful for scaling the images:
				eventArgs.Graphics.InterpolationMode = InterpolationMode.HighQualityBilinear;

				// Draw expand/collapse button image.
				int buttonStatus;
				var hitTestInfo = this.HitTest();
				// Frames 0 and 1 are collapsed and expanded. Frames 2 and 3 are the same states
				// when the hit test reports this group's expand button.
				if (ReferenceEquals(hitTestInfo.Group, eventArgs.Group) && (hitTestInfo.Locations & BetterListViewHitTestLocations.GroupExpandButton) == BetterListViewHitTestLocations.GroupExpandButton)
					buttonStatus = eventArgs.Group.IsExpanded ? 3 : 2;
				else buttonStatus = eventArgs.Group.IsExpanded ? 1 : 0;
				// The 16x16 source frame is scaled into the button bounds using the bilinear mode
				// set above.
				// The image list hands out a new copy of the image each time, so it is disposed here.
				Image buttonImage = this.imageListExpando.Images[buttonStatus];
				eventArgs.Graphics.DrawImage(buttonImage, eventArgs.GroupBounds.BoundsExpandButton, 0, 0, SizeExpandButton, SizeExpandButton, GraphicsUnit.Pixel);
				buttonImage.Dispose();

				// Draw custom selection.
				Brush backgroundBrush = new LinearGradientBrush(eventArgs.GroupBounds.BoundsSelection, Color.FromArgb(64, Color.Orange), Color.Transparent, LinearGradientMode.Vertical);
				eventArgs.Graphics.FillRectangle(backgroundBrush, eventArgs.GroupBounds.BoundsSelection);
				backgroundBrush.Dispose();

				// Manually draw separator.
				var left = eventArgs.GroupBounds.BoundsText.Right + SpacingSeparator;
				var right = eventArgs.GroupBounds.BoundsInner.Right - SpacingSeparator;
				if (left < right) {
					// Vertical middle of the inner bounds: top 10 and bottom 42 give 26.
					var top = (eventArgs.GroupBounds.BoundsInner.Top + eventArgs.GroupBounds.BoundsInner.Bottom) >> 1;
					var pen = new Pen(Color.FromArgb(128, Color.Coral), 3f);
					pen.DashStyle = DashStyle.Dot;
					eventArgs.Graphics.DrawLine(pen, left, top, right, top);
					pen.Dispose();
				}
			}
		}

		// Handles owner drawing of the items.
		protected override void OnDrawItem(BetterListViewDrawItemEventArgs eventArgs) {

			// Skip default graphics.
			if (eventArgs.Item.Index == 2)
				eventArgs.DrawText = false;
			// DrawText is cleared before this call, so the base leaves the text out and the
			// outline below is the only text drawn.
			base.OnDrawItem(eventArgs);

			// Suits the second item only.
			if (eventArgs.Item.Index == 1) {

				// Draw overlay images.
				for (int index = 2; index < 5; index++)
					eventArgs.Graphics.DrawImage(this.imageItem, new Rectangle(eventArgs.ItemBounds.BoundsInner.Left + index * this.imageItem.Width, eventArgs.ItemBounds.BoundsInner.Top, this.imageItem.Width, this.imageItem.Height), 0, 0, this.imageItem.Width, this.imageItem.Height, GraphicsUnit.Pixel);
			}

			// Suits the third item only.
			if (eventArgs.Item.Index == 2) {

				// Draw large text by user.
				var smoothingMode = eventArgs.Graphics.SmoothingMode;
				// The Graphics object is shared with later drawing, so the smoothing mode is
				// restored below.
				eventArgs.Graphics.SmoothingMode = SmoothingMode.HighQuality;
				var graphicsPath = new GraphicsPath();
				var textBounds = eventArgs.ItemBounds.SubItemBounds[0].BoundsInner;
				// The hot item is drawn 1.5 times larger, and other states 1.2 times.
				Font font = new Font(eventArgs.Item.Font.FontFamily, ((eventArgs.ItemStateInfo.ItemState & BetterListViewStates.Hot) == BetterListViewStates.Hot) ? (eventArgs.Item.Font.Size * 1.5F) : (eventArgs.Item.Font.Size * 1.2F), eventArgs.Item.Font.Style);
				var textSize = Size.Ceiling(eventArgs.Graphics.MeasureString(eventArgs.Item.Text, font, textBounds.Width, StringFormat.GenericDefault));
				// AddString takes the em size in pixels, so points are converted: 12 pt at 96 DPI
				// gives 16 px. The vertical offset is clamped at 0, but the horizontal one goes
				// negative when the text is wider than its bounds.
				graphicsPath.AddString(eventArgs.Item.Text, font.FontFamily, (int)font.Style, eventArgs.Graphics.DpiY * font.Size / 72F, new Point(textBounds.Left + ((textBounds.Width - textSize.Width) >> 1), textBounds.Top + Math.Max((textBounds.Height - textSize.Height) >> 1, 0)), StringFormat.GenericDefault);
				Pen pen = new Pen(Color.FromArgb(192, eventArgs.Item.ForeColor), 1F);
				eventArgs.Graphics.DrawPath(pen, graphicsPath);
				pen.Dispose();
				graphicsPath.Dispose();
				font.Dispose();
				eventArgs.Graphics.SmoothingMode = smoothingMode;
			}
		}

		// Handles owner drawing of items' background.
		protected override void OnDrawItemBackground(BetterListViewDrawItemBackgroundEventArgs eventArgs) {

			// Draw default background.
			base.OnDrawItemBackground(eventArgs);

			// Suits the fourth item only.
			if (eventArgs.Item.Index == 3) {
				// Drawn after the base background, so the gradient tints it rather than replacing
				// it.
				Brush backroundBrush = new LinearGradientBrush(eventArgs.ItemBounds.BoundsInner, Color.FromArgb(64, Color.Blue), Color.Transparent, LinearGradientMode.ForwardDiagonal);
				eventArgs.Graphics.FillRectangle(backroundBrush, eventArgs.ItemBounds.BoundsInner);
				backroundBrush.Dispose();
			}
		}

	}
}
