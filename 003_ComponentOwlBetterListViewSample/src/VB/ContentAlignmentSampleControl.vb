Imports System.Drawing
Imports ComponentOwl.BetterListView
Imports ComponentOwl.Samples


Namespace ComponentOwl.BetterListView.Samples.VB

    <SampleControl("Content Alignment", "Main features", "How to arbitrarily align images and text in column headers, items, sub-items and groups.")> _
    <System.ComponentModel.ToolboxItem(False)> _
    Friend NotInheritable Class ContentAlignmentSampleControl
        Inherits SampleControl

        ''' <summary>
        ''' Manifest resource name of the image on every column header. It must match the embedded
        ''' resource name exactly, or GetManifestResourceStream returns Nothing and the constructor
        ''' fails while loading the image.
        ''' </summary>
        Private Const PathImageColumn As String = "ComponentOwl.BetterListView.Samples.VB.icon-column.png"

        ''' <summary>
        ''' The same naming rule applies to this image, which both group headers share.
        ''' </summary>
        Private Const PathImageGroup As String = "ComponentOwl.BetterListView.Samples.VB.icon-group.png"

        ''' <summary>
        ''' The same naming rule applies to this image, which every item and the image-only sub-item
        ''' share.
        ''' </summary>
        Private Const PathImageItem As String = "ComponentOwl.BetterListView.Samples.VB.icon-item.png"

        ''' <summary>
        ''' Loads each of the three images once and reuses those Image instances across headers,
        ''' groups and items, then builds the complete list before handing it to the base class.
        ''' </summary>
        Public Sub New()
            ' Resources are looked up in the assembly that runs this code, so the three images
            ' must be embedded in the same project as this class.
            Dim assembly = Reflection.Assembly.GetExecutingAssembly()
            Dim imageColumn = Image.FromStream(assembly.GetManifestResourceStream(PathImageColumn))
            Dim imageGroup = Image.FromStream(assembly.GetManifestResourceStream(PathImageGroup))
            Dim imageItem = Image.FromStream(assembly.GetManifestResourceStream(PathImageItem))

            Dim listView = New BetterListView()
            ' Paired with EndUpdate below so that the column, group and item additions are applied
            ' as one batch; further changes to the list belong between the two calls.
            listView.BeginUpdate()

            ' CInt(64 * 2.25) gives 144, so the first three headers are 144 wide and the last is
            ' 64. The fourth header has no text, so only its image alignment, right and bottom, is
            ' visible.
            listView.Columns.AddRange( _
                New BetterListViewColumnHeader() { _
                    New BetterListViewColumnHeader() With {.AlignVertical = TextAlignmentVertical.Top, .Image = imageColumn, .Text = "Top", .Width = CInt(64 * 2.25)}, _
                    New BetterListViewColumnHeader() With {.AlignVertical = TextAlignmentVertical.Middle, .Image = imageColumn, .Text = "Middle", .Width = CInt(64 * 2.25)}, _
                    New BetterListViewColumnHeader() With {.AlignHorizontalImage = BetterListViewImageAlignmentHorizontal.Left, .AlignVertical = TextAlignmentVertical.Bottom, .Image = imageColumn, .Text = "Bottom", .Width = CInt(64 * 2.25)}, _
                    New BetterListViewColumnHeader() With {.AlignHorizontalImage = BetterListViewImageAlignmentHorizontal.Right, .AlignVertical = TextAlignmentVertical.Bottom, .Image = imageColumn, .Width = 64} _
                    })

            ' The first group changes only where its header image sits, and the second changes
            ' only where its header text sits, so each group's title names the setting it shows.
            listView.Groups.AddRange( _
                New BetterListViewGroup() { _
                    New BetterListViewGroup() With {.Header = "Image alignment", .HeaderAlignmentHorizontalImage = BetterListViewImageAlignmentHorizontal.Left, .Image = imageGroup}, _
                    New BetterListViewGroup() With {.Header = "Text alignment", .HeaderAlignmentHorizontal = TextAlignmentHorizontal.Center, .Image = imageGroup} _
                    })

            ' Groups(0) and Groups(1) are positions from the AddRange above. Reordering the groups
            ' moves these items between them.
            Dim item = New BetterListViewItem() With {.Group = listView.Groups(0), .Text = "Centered"}
            ' This item is built outside the array so its image-only sub-item can be added before
            ' the item joins the list.
            item.SubItems.Add(New BetterListViewSubItem() With {.AlignHorizontalImage = BetterListViewImageAlignmentHorizontal.Right, .Image = imageItem})

            ' The first three items fall in the image-alignment group and differ in image
            ' placement. The last three fall in the text-alignment group and each pairs a
            ' horizontal setting with a vertical one.
            listView.Items.AddRange( _
                New BetterListViewItem() { _
                    item, _
                    New BetterListViewItem("Image before text") With {.Group = listView.Groups(0), .Image = imageItem}, _
                    New BetterListViewItem("Image after text") With {.AlignHorizontalImage = BetterListViewImageAlignmentHorizontal.Left, .AlignVerticalImage = BetterListViewImageAlignmentVertical.Below, .Group = listView.Groups(0), .Image = imageItem}, _
                    New BetterListViewItem("Top left") With {.AlignHorizontal = TextAlignmentHorizontal.Left, .AlignVertical = TextAlignmentVertical.Top, .Group = listView.Groups(1), .Image = imageItem}, _
                    New BetterListViewItem("Middle center") With {.AlignHorizontal = TextAlignmentHorizontal.Center, .AlignVertical = TextAlignmentVertical.Middle, .Group = listView.Groups(1), .Image = imageItem}, _
                    New BetterListViewItem("Bottom Right") With {.AlignHorizontal = TextAlignmentHorizontal.Right, .AlignVertical = TextAlignmentVertical.Bottom, .Group = listView.Groups(1), .Image = imageItem} _
                    })

            ' With full-row selection turned off, the highlight does not cover the whole row, so
            ' the item alignment is easier to see.
            listView.FullRowSelect = False
            ' Without this the group headers and their alignment settings are not shown.
            listView.ShowGroups = True

            ' Closes the batch opened by BeginUpdate, after the display options above are set.
            listView.EndUpdate()

            ' The finished list is passed as the first control, and the other two arguments are
            ' left as Nothing.
            MyBase.SetControls(listView, Nothing, Nothing)
        End Sub

    End Class

End Namespace
