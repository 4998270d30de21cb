' Fills a thumbnail view with photos read from resources embedded in the assembly, in three groups
' that share one group icon. The constructor stops right after InitializeComponent in design mode.
' Otherwise it builds the groups, then item collections whose images come from GetResourceImage,
' adds those items to the list and to the matching group, and sets the thumbnail view, all inside
' a BeginUpdate/EndUpdate pair.
Imports System.ComponentModel
Imports System.Reflection

Namespace ComponentOwl.BetterListView.Samples.VB
<System.ComponentModel.ToolboxItem(False)> _
Friend NotInheritable Partial Class ThumbnailsSampleContentControl
	Inherits UserControl
	''' <summary>
	''' Resource-name prefix. GetResourceImage appends the file name, for example "ireland1.jpg"
	''' gives "ComponentOwl.BetterListView.Samples.VB.thumbnails-ireland1.jpg".
	''' </summary>
	Private Const PathResourcesBase As String = "ComponentOwl.BetterListView.Samples.VB." & "thumbnails-"

    Public ReadOnly Property ListViewComponent As BetterListView
        Get
            Return Me.listView
        End Get
    End Property

    Public Sub New()
        ' Required for Windows Form Designer support
        MyBase.New()

        InitializeComponent()

        ' In the designer, skip loading resources and filling the list.
        If LicenseManager.UsageMode = LicenseUsageMode.Designtime Then
            Return
        End If

        listView.BeginUpdate()

        ' Group.
        Dim g1 = New BetterListViewGroup("Trip to Ireland")
        Dim g2 = New BetterListViewGroup("Belfast 2010")
        Dim g3 = New BetterListViewGroup("On The Walk")

        listView.Groups.AddRange(New BetterListViewGroup() {g1, g2, g3})

        Dim imageGroup = GetResourceImage("icon-group.png")

        ' One Image instance is shared by every group.
        For Each g In listView.Groups
            g.Image = imageGroup
        Next

        ' Items to add.
        Dim ireland = New BetterListViewItemCollection(New BetterListViewItem() {New BetterListViewItem(GetResourceImage("ireland1.jpg"), "Galway Church"), New BetterListViewItem(GetResourceImage("ireland2.jpg"), "Inishmore"), New BetterListViewItem(GetResourceImage("ireland3.jpg"), "View from Boat"), New BetterListViewItem(GetResourceImage("ireland4.jpg"), "Dooley"), New BetterListViewItem(GetResourceImage("ireland5.jpg"), "Grass"), New BetterListViewItem(GetResourceImage("ireland6.jpg"), "Carauntoohill"), New BetterListViewItem(GetResourceImage("ireland7.jpg"), "Horses"), New BetterListViewItem(GetResourceImage("ireland8.jpg"), "Tower")})
        Dim belfast = New BetterListViewItemCollection(New BetterListViewItem() {New BetterListViewItem(GetResourceImage("belfast1.jpg"), "Palm House 1"), New BetterListViewItem(GetResourceImage("belfast2.jpg"), "Gardens 2"), New BetterListViewItem(GetResourceImage("belfast3.jpg"), "Entries"), New BetterListViewItem(GetResourceImage("belfast4.jpg"), "Gardens 1"), New BetterListViewItem(GetResourceImage("belfast5.jpg"), "Palm House 2")})
        Dim walk = New BetterListViewItemCollection(New BetterListViewItem() {New BetterListViewItem(GetResourceImage("walk1.jpg"), "walk-01"), New BetterListViewItem(GetResourceImage("walk2.jpg"), "walk-02"), New BetterListViewItem(GetResourceImage("walk3.jpg"), "walk-03"), New BetterListViewItem(GetResourceImage("walk4.jpg"), "walk-04"), New BetterListViewItem(GetResourceImage("walk5.jpg"), "walk-05"), New BetterListViewItem(GetResourceImage("walk6.jpg"), "walk-06")})

        ' Items go into the list first, then into groups by index. Groups(0) to Groups(2) follow
        ' the AddRange order above: Ireland, Belfast, walk.
        listView.Items.AddRange(ireland)
        listView.Items.AddRange(belfast)
        listView.Items.AddRange(walk)
        listView.Groups(0).Items.AddRange(ireland)
        listView.Groups(1).Items.AddRange(belfast)
        listView.Groups(2).Items.AddRange(walk)

        listView.Font = Global.ComponentOwl.Samples.WinFormsUtils.CreateFont(10.0F)
        ' Images are not auto-sized, so the thumbnail size setting can govern them.
        listView.LayoutItemsThumbnails.AutoSizeImages = False
        listView.ShowGroups = True
        listView.View = BetterListViewView.Thumbnails

        listView.EndUpdate()
    End Sub
	Private Shared Function GetResourceImage(ByVal filename As String) As Image
		' The resource stream is not closed here, because Image.FromStream needs the stream to
		' stay open for as long as the image is used.
		Return Image.FromStream(Assembly.GetExecutingAssembly().GetManifestResourceStream(ThumbnailsSampleContentControl.PathResourcesBase & filename))
	End Function

End Class
End Namespace
