Namespace ComponentOwl.BetterListView.Samples.VB
<Global.ComponentOwl.Samples.SampleControl("Thumbnails", "Main features", "View for showing images of arbitrary sizes.", Global.ComponentOwl.Samples.SampleOptions.Mainstream)> _
<System.ComponentModel.ToolboxItem(False)> _
Friend NotInheritable Class ThumbnailsSampleControl
	Inherits Global.ComponentOwl.Samples.SampleControl
	''' <summary>
	''' Thumbnail size in steps of 32 px, 1 to 16; the list shows 128 px thumbnails at first.
	''' </summary>
	Private thumbnailSize As Integer = 4

	Public Sub New()
		MyBase.New(640, 512, False)

        Dim content = New ThumbnailsSampleContentControl()
        AddHandler content.ListViewComponent.MouseWheel, AddressOf ListViewMouseWheel
        ' Passes both the list and its container, with no third control.
        SetControls(content.ListViewComponent, content, Nothing)
	End Sub

	Private Sub ListViewMouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
		' Only Ctrl alone zooms, one step per wheel event, kept within 1 to 16.
		If e.Delta <> 0 AndAlso ModifierKeys = Keys.Control Then
			thumbnailSize = If(e.Delta > 0, Math.Min(thumbnailSize + 1, 16), Math.Max(thumbnailSize - 1, 1))
			CType(sender, BetterListView).LayoutItemsCurrent.SubItemImageSizes = New BetterListViewImageSize() {New BetterListViewImageSize(thumbnailSize * 32)}
		End If
	End Sub
End Class
End Namespace
