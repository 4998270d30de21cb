Namespace ComponentOwl.BetterListView.Samples.VB
<Global.ComponentOwl.Samples.SampleControl("Thumbnails", "Main features", "View for showing images of arbitrary sizes.", Global.ComponentOwl.Samples.SampleOptions.Mainstream)> _
<System.ComponentModel.ToolboxItem(False)> _
Friend NotInheritable Class ThumbnailsSampleControl
	Inherits Global.ComponentOwl.Samples.SampleControl
	Public Sub New()
		MyBase.New(640, 512, False)

        Dim content = New ThumbnailsSampleContentControl()
        ' Passes both the list and its container, with no third control.
        SetControls(content.ListViewComponent, content, Nothing)
	End Sub
End Class
End Namespace
