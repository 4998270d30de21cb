/*
 * Defines two sample controls, each of which builds a content control in its constructor and
 * passes that control's list view, the content itself and an optional options control to the base
 * class through SetControls.
 */
using System.Windows.Forms;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp {
    [SampleControl("Drag and Drop", "Main features", "Drag and Drop settings (effects and behaviors) in Better ListView.")]
    [System.ComponentModel.ToolboxItem(false)]
    sealed class DragDropSampleControl : SampleControl {

        public DragDropSampleControl() : base(552, 448, false) {

            var contentControl = new DragDropContentControl();
            // The options control receives the same list view instance that the content control
            // exposes.
            var optionsControl = new DragDropOptionsControl(contentControl.ListView);

            SetControls(contentControl.ListView, contentControl, optionsControl);
        }
    }

    [System.ComponentModel.ToolboxItem(false)]
    [SampleControl("Embedded Controls", "Main features", "How to set up custom editing controls.", SampleOptions.HasLargeList)]
    sealed class EmbeddedControlSampleControl : SampleControl {

        public EmbeddedControlSampleControl() : base(512, 360, false) {

            var contentControl = new EmbeddedControlSampleContentControl();

            // Unlike the drag-and-drop sample, this one passes null in place of an options
            // control.
            SetControls(contentControl.ListViewControl, contentControl, null);
        }
    }
}
