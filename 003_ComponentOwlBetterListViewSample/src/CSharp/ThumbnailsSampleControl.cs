/*
 * Sets up a thumbnail list view sample. The constructor builds the content control, passes its
 * list view to the options control, and registers both with the base class. Holding Ctrl while
 * turning the mouse wheel steps the options control's thumbnail size up or down by one, clamped to
 * that control's minimum and maximum sizes.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp {
    /// <summary>How to use Thumbnails view.</summary>
    [SampleControl("Thumbnails", "Main features", "View for showing images of arbitrary sizes.", SampleOptions.ShowDotNetImages)]
    [ToolboxItem(false)]
    internal sealed class ThumbnailsSampleControl : SampleControl {
        public ThumbnailsSampleControl() : base(640, 512, false) {
            ThumbnailsSampleContentControl contentControl=new ThumbnailsSampleContentControl();
            ThumbnailsOptionsControl optionsControl=new ThumbnailsOptionsControl(contentControl.ListView);

            contentControl.ListView.MouseWheel+=BetterListViewOnMouseWheel;
            SetControls(contentControl.ListView, contentControl, optionsControl);
         }

        private void BetterListViewOnMouseWheel(object sender, MouseEventArgs eventArgs) {
            // The check requires exactly Ctrl, so Ctrl+Shift or a plain wheel leaves normal
            // scrolling alone. At the maximum, a forward notch computes maximum+1, and Math.Min
            // keeps the size at the maximum.
            if(eventArgs.Delta!=0 && ModifierKeys==Keys.Control) {
                var ucControl=(ThumbnailsOptionsControl)OptionsControl;
                if(eventArgs.Delta>0) ucControl.CurrentThumbnailSize=Math.Min(ucControl.CurrentThumbnailSize+1, ThumbnailsOptionsControl.MaximumThumbnailSize);
                else ucControl.CurrentThumbnailSize=Math.Max(ucControl.CurrentThumbnailSize-1, ThumbnailsOptionsControl.MinimumThumbnailSize);
            }
        }
    }
}
