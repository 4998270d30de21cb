/*
 * Assembles the data binding sample: it builds the content control, gives the options control that
 * control's list view and grid, and answers the content control's request for the data source type
 * by reading the options control's current selection.
 */
using System.ComponentModel;
using System.Windows.Forms;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
    [SampleControl("Data Binding", "Main features",
        "Full support of complex data binding (populating, editing, reordeing and sorting).",
        SampleOptions.Horizontal)]
    [ToolboxItem(false)]
    internal sealed class DataBindSampleControl : SampleControl
    {
        public DataBindSampleControl()
        {
            DataBindContentControl contentControl = new DataBindContentControl();
            contentControl.GetDataSourceType += this.ContentControlOnGetDataSourceType;

            // Needs the content control built first, since both controls it works on come from it.
            DataBindOptionsControl optionsControl = new DataBindOptionsControl(contentControl.ControlListView, contentControl.ControlDataGridView);

            SetControls(contentControl.ControlListView, contentControl, optionsControl);
        }

        private DataSourceType ContentControlOnGetDataSourceType()
        {
            return ((DataBindOptionsControl)this.OptionsControl).CurrentDataSourceType;
        }
    }
}
