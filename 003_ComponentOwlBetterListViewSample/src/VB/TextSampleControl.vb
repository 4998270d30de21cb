Namespace ComponentOwl.BetterListView.Samples.VB
''' <summary>
''' Marks this control as a sample, carrying its three text labels and the Newest option.
''' </summary>
<Global.ComponentOwl.Samples.SampleControl("Text Formatting", "Main features", "Using various text trimming and wrapping methods.", Global.ComponentOwl.Samples.SampleOptions.Newest)> _
<System.ComponentModel.ToolboxItem(False)> _
Friend NotInheritable Class TextSampleControl
	Inherits Global.ComponentOwl.Samples.SampleControl
	Public Sub New()
		MyBase.New(640, 512, False)

        ' The content control must be built before SetControls, since both it and its
        ' ListViewComponent are passed on.
        Dim content = New TextSampleContentControl()
        ' Passes both the list and its container, with no third control.
        SetControls(content.ListViewComponent, content, Nothing)
	End Sub
End Class
End Namespace
