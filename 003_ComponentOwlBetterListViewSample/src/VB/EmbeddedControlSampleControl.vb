' Registers a fixed-size sample, 512 by 360, that shows custom editing controls. It builds the
' sample content and passes its list view and the content itself to the base class, with no third
' control.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports ComponentOwl.BetterListView
Imports ComponentOwl.Samples
Imports ComponentOwl.BetterListView.Samples

Namespace ComponentOwl.BetterListView.Samples.VB

  <ToolboxItem(False)> _
  <SampleControlAttribute("Embedded Controls", "Main features", "How to set up custom editing controls.", SampleOptions.NoScroll)> _
  Friend NotInheritable Class EmbeddedControlSampleControl
    Inherits SampleControl
    Public Sub New()
      MyBase.New(512, 360, False)
      Dim sampleContent As New EmbeddedControlSampleContentControl()
      SetControls(sampleContent.ListViewControl, sampleContent, Nothing)
    End Sub
  End Class

End Namespace
