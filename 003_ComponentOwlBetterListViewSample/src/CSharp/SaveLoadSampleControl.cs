namespace ComponentOwl.BetterListView.Samples.CSharp
{
  using System.ComponentModel;
  using System.Diagnostics.CodeAnalysis;
  using ComponentOwl.Samples;


  /// <summary>
  /// Hosts the content panel as a sample. The list is passed separately from the panel that
  /// contains it, and the last argument is left null.
  /// </summary>
  [ToolboxItem(false)]
  [SampleControl("Save/Load Content", "Main features", "How to save and load control content using XML or binary format.", SampleOptions.SkinRelatedPart)]
  [SuppressMessage("Microsoft.Design", "CA1061:DoNotHideBaseClassMethods")]
  internal sealed class SaveLoadSampleControl : SampleControl
  {
    #region Constructors

    /// <summary>
    /// Initializes a new instance of the <see cref="SaveLoadSampleControl" /> class.
    /// </summary>
    public SaveLoadSampleControl()
      : base(720, 512, false)
    {
      // The control.
      SaveLoadSampleContentControl content = new SaveLoadSampleContentControl();

      // Call this to set sample's controls.
      this.SetControls(content.ListView, content, null);
    }

    #endregion
  }
}
