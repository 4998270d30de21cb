/*
 * Builds the sorting sample: a content control is created, its list view is handed to an options
 * control, and the list view, content and options are then registered with the base sample
 * control.
 */
using System.ComponentModel;

using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
    /// <summary>
    /// Sample control that demonstrates the sorting feature.
    /// </summary>
    [SampleControlAttribute("Sorting", "Main features", "Using multi-column sorting and custom item comparers.")]
    [ToolboxItem(false)]
    internal sealed class SortSampleControl : SampleControl
    {
        public SortSampleControl()
        {
            SortSampleContentControl content = new SortSampleContentControl();

            // The options control is given the content's own list view, so both work on one
            // instance, which means the content must be built first.
            SortOptionsControl options = new SortOptionsControl(content.ListView);

            this.SetControls(content.ListView, content, options);
        }
    }
}
