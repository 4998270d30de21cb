Imports System.Drawing
Imports Xunit

Namespace ComponentOwl.BetterListView.Samples.VB.Tests

  ''' <summary>
  '''  The samples whose list views the user drags on: items within the list, column headers.
  ''' </summary>
  Public Class DragTests

    ''' <summary>
    '''  A child item dragged below a top-level item becomes a top-level item there, in that item's group.
    ''' </summary>
    <Fact()> _
    Public Sub ItemDraggedBelowAnotherMovesThere()
      RunOnStaThread(AddressOf ReorderItems)
    End Sub

    Private Shared Sub ReorderItems()
      Dim sample As New ItemReorderSampleControl()
      Dim listView = CType(sample.Component, BetterListView)
      Using ShowSample(sample, New Size(400, 500))
        Dim kilo = listView.Items(3).ChildItems(1)
        Dim mike = kilo.ChildItems(0)
        Dim echo = listView.Items(4)
        Dim row = echo.Bounds.BoundsOuter
        Drag(listView, Middle(mike.Bounds.SubItemBounds(0).BoundsText), New Point(row.Left + 40, row.Bottom - 2))
        Assert.Equal(New String() {"Alpha item", "Bravo item", "Charlie item", "Delta item", "Echo item", "Mike item", "Foxtrot item"}, Texts(listView.Items))
        Assert.Null(mike.ParentItem)
        Assert.Same(listView.Groups(0), mike.Group)
        Assert.Equal(New String() {"November item", "Oscar item"}, Texts(kilo.ChildItems))
      End Using
    End Sub

    ''' <summary>
    '''  A header dragged to the left edge makes its column (with its cells) the first one; a move that the
    '''  ColumnReorder handler vetoes leaves the columns as they are.
    ''' </summary>
    <Fact()> _
    Public Sub HeaderDraggedToANewPlaceReordersTheColumns()
      RunOnStaThread(AddressOf ReorderColumns)
    End Sub

    Private Shared Sub ReorderColumns()
      Dim sample As New ColumnReorderSampleControl()
      Dim listView = CType(sample.Component, BetterListView)
      Using ShowSample(sample, sample.Size)
        Dim reordered As New List(Of String)()
        Dim columnTexts = Function() Enumerable.Range(0, listView.Columns.Count).Select(Function(column) listView.Columns(column).Text).ToArray()
        AddHandler listView.ColumnReordered, Sub(sender As Object, e As BetterListViewColumnReorderedEventArgs) reordered.Add(listView.Columns(0).Text)
        ' The headers lie side by side from the border (1 px) at the top; Title is the third one.
        Dim title As New Point(1 + 128 + 64 + 64, 8)
        Drag(listView, title, New Point(6, 8))
        Assert.Equal(New String() {"Title", "Artist", "Track", "Duration", "Album Name"}, columnTexts())
        Assert.Equal(New String() {"See The Sun", "Dido", "11", "10:37", "Life for Rent"}, listView.Items(0).SubItems.Select(Function(subItem) subItem.Text).ToArray())
        Assert.Equal(New String() {"Title"}, reordered.ToArray())

        AddHandler listView.ColumnReorder, Sub(sender As Object, e As BetterListViewColumnReorderEventArgs) e.Cancel = True
        Dim track As New Point(1 + 128 + 128 + 32, 8)
        Drag(listView, track, New Point(6, 8))
        Assert.Equal(New String() {"Title", "Artist", "Track", "Duration", "Album Name"}, columnTexts())
        Assert.Equal(1, reordered.Count)
      End Using
    End Sub

  End Class

End Namespace
