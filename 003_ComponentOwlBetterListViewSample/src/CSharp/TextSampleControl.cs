using ComponentOwl.Samples;
using System.ComponentModel;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
    /// <summary>
    /// Represents sample control.
    /// </summary>
    [SampleControl("Text Formatting", "Main features", "Using various text trimming and wrapping methods.", 
        SampleOptions.Text)]
    [ToolboxItem(false)]
    sealed internal class TextSampleControl : SampleControl
    {
        #region ~~~ Constructor ~~~

        /// <summary>
        /// Initializes a new instance of the <see cref="TextSampleControl" /> class.
        /// </summary>
        public TextSampleControl() : base(640, 512, false)
        {
            // The content is created first because the options control is bound to the list view
            // that the content owns.
            var content = new TextSampleContentControl();
            var options = new TextOptionsControl(content.ListView);

            this.SetControls(content.ListView, content, options);
        }

        #endregion
    }
}
