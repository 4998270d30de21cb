/*
 * Hosts a label-editing sample whose list comes from a content control, with an options control
 * bound to that same list.
 */
using System.ComponentModel;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp {
    [ToolboxItem(false)]
    [ComponentOwl.Samples.SampleControlAttribute("Label Edit", "Main features", "Item and sub-item label editing capabilities.")]
    internal sealed class LabelEditSampleControl : ComponentOwl.Samples.SampleControl {

        public LabelEditSampleControl()
            : base(512, 256, false) {
                LabelEditContentControl contentControl = new LabelEditContentControl();
                // Built from the content control's ListView, so both controls share one list
                // instance.
                LabelEditOptionsControl optionsControl = new LabelEditOptionsControl(contentControl.ListView);
                base.SetControls(contentControl.ListView, contentControl, optionsControl);
        }
    }
}
