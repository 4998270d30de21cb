Imports System.Drawing
Imports Xunit

Namespace ComponentOwl.BetterListView.Samples.VB.Tests

  Public Class ContextMenuTests

    ''' <summary>
    '''  A right click on the column header, the group, the item and empty space each opens that part's menu
    '''  (the common one for empty space); Shift+F10 opens the selected item's menu below it.
    ''' </summary>
    <Fact()> _
    Public Sub RightClickOpensTheMenuOfThePartClicked()
      RunOnStaThread(AddressOf OpenMenus)
    End Sub

    Private Shared Sub OpenMenus()
      Dim sample As New ContextMenuSampleControl()
      Dim listView = CType(sample.Component, BetterListView)
      Using form As New Form()
        form.ClientSize = sample.Size
        listView.Bounds = New Rectangle(Point.Empty, sample.Size)
        form.Controls.Add(listView)
        form.Show()
        Application.DoEvents()

        Dim item = listView.Items(0)
        Dim strips() As ContextMenuStrip = {listView.ContextMenuStripColumns, listView.ContextMenuStripGroups, listView.ContextMenuStripItems, listView.ContextMenuStrip}
        ' The group header lies just above its item.
        Dim parts() As Point = {New Point(20, 8), New Point(40, item.Bounds.BoundsSpacing.Top - 4), Middle(item.Bounds.BoundsOuter), New Point(20, listView.ClientSize.Height - 20)}
        For part As Integer = 0 To parts.Length - 1
          Click(listView, parts(part), MouseButtons.Right)
          For Each strip As ContextMenuStrip In strips
            Assert.Equal(strip Is strips(part), strip.Visible)
          Next
          strips(part).Close()
        Next

        ' The right click selected the item.
        Key(listView, Keys.Shift Or Keys.F10)
        Assert.True(listView.ContextMenuStripItems.Visible)
        Dim selection = item.Bounds.BoundsSelection
        Assert.Equal(listView.PointToScreen(New Point(selection.Left, selection.Bottom)), listView.ContextMenuStripItems.Bounds.Location)
        listView.ContextMenuStripItems.Close()
      End Using
    End Sub

  End Class

End Namespace
