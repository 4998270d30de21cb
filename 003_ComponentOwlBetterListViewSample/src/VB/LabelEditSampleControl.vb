' Registers the label-editing demo: the constructor builds a LabelEditContentControl and hands its
' list view and the content control itself to SetControls, with Nothing as the third argument.
Imports ComponentOwl.BetterListView
Imports ComponentOwl.Samples

Namespace ComponentOwl.BetterListView.Samples.VB
  
  ''' <summary>
  '''  Label Edit sample control.
  ''' </summary>
  <SampleControl("Label Edit", "Main features", "Item and sub-item label editing capabilities.")> _
  <System.ComponentModel.ToolboxItem(False)> _
  Friend NotInheritable Class LabelEditSampleControl
    Inherits SampleControl
    
    ''' <summary>
    '''  Standard constructor.
    ''' </summary>
    Public Sub New()
      MyBase.New(512, 256, False)
      Dim content As New LabelEditContentControl()
      Me.SetControls(content.ListViewControl, content, Nothing)
    End Sub
    
  End Class
  
End Namespace
