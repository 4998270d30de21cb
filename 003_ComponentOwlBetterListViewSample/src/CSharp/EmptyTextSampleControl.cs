using System;
using System.Drawing;
using System.Windows.Forms;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
    [SampleControl("Empty Text", "Other features", "Displaying custom text in case there are no items present in the list.", SampleOptions.Recommended)]
    internal sealed class EmptyTextSampleControl : SampleControl
    {
        /// <summary>
        /// No items are ever added to this list, so the empty text assigned below stays visible.
        /// </summary>
        public EmptyTextSampleControl() : base(320, 320, false)
        {
		// BEGIN-SNIPPET: CS_EMPTYTEXT
		BetterListView listView = new BetterListView();

		// DOCREGION: 1; EmptyText = "This text appears"
		string EmptyText = "Items are not displayed," + Environment.NewLine + "so this text appears.";

		// DOCREGION: 1; Font(s)  = new Font("Tahoma", 16F, FontStyle.Bold)
		Font font = new Font("Tahoma", 16F, FontStyle.Bold);

		// DOCREGION: 1; Color    = Color.RoyalBlue
		Color color = Color.RoyalBlue;

		// FOR BACKGROUND:
		// DOCREGION: and BackColor = White
		listView.BackColor = Color.White;
		// The white back color is set explicitly, so the blue text always has the same background.
		listView.Dock = DockStyle.Fill;

		// DOCREGION: 1
		listView.EmptyText = new BetterListViewEmptyText(EmptyText, font, color);

		// END-SNIPPET

		this.SetControls(listView, null, null);
	}
}
}
