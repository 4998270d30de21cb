/*
 * Shows a list view that lives inside a separate content control by handing both the content
 * control's ListView and the content control itself to SetControls.
 */
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using ComponentOwl.BetterListView;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp {
	[SampleControl("Performance", "Main features", "Improving performance of the control.")]
	[ToolboxItem(false)]
	sealed class PerformanceSampleControl : SampleControl {

		public PerformanceSampleControl() {
			var performanceSample = new PerformanceSampleContentControl();
			SetControls(performanceSample.ListView, performanceSample);
		}

	}
}
