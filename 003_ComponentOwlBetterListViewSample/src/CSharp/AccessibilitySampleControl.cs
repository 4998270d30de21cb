/*
 * Shows the accessibility demo in the samples host. The constructor builds an
 * AccessibilityContentControl, then passes that content's ListView and the content control itself
 * to SetControls.
 */
using System.Windows.Forms;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
	[SampleControl("Accessibility","Other features","Support for Windows Accessibility (the control can be used by visually and motorically impaired people).")]
	[System.ComponentModel.ToolboxItem(false)]
	sealed class AccessibilitySampleControl : SampleControl
	{
		#region Constructors

		public AccessibilitySampleControl()
			: base(816, 512, false)
		{
			var content = new AccessibilityContentControl();
			// The list view comes from inside the content control, so the content is created
			// before this call.
			this.SetControls(content.ListView, content, null);
		}

		#endregion
	}
}
