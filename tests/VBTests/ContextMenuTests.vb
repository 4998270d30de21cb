Imports System.Drawing
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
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
          RightClick(listView, parts(part))
          For Each strip As ContextMenuStrip In strips
            Assert.Equal(strip Is strips(part), strip.Visible)
          Next
          strips(part).Close()
        Next

        ' The right click selected the item.
        Raise(listView, "OnKeyDown", New KeyEventArgs(Keys.Shift Or Keys.F10))
        Assert.True(listView.ContextMenuStripItems.Visible)
        Dim selection = item.Bounds.BoundsSelection
        Assert.Equal(listView.PointToScreen(New Point(selection.Left, selection.Bottom)), listView.ContextMenuStripItems.Bounds.Location)
        listView.ContextMenuStripItems.Close()
      End Using
    End Sub

    Private Shared Function Middle(ByVal rectangle As Rectangle) As Point
      Return New Point(rectangle.Left + rectangle.Width \ 2, rectangle.Top + rectangle.Height \ 2)
    End Function

    ''' <summary>
    '''  Sends a right click to the control through its own On... handlers, as Windows Forms does.
    ''' </summary>
    Private Shared Sub RightClick(ByVal control As Control, ByVal location As Point)
      Dim args As New MouseEventArgs(MouseButtons.Right, 1, location.X, location.Y, 0)
      Raise(control, "OnMouseDown", args)
      Raise(control, "OnMouseUp", args)
      Raise(control, "OnClick", args)
      Raise(control, "OnMouseClick", args)
    End Sub

    Private Shared Sub Raise(ByVal control As Control, ByVal handler As String, ByVal eventArgs As Object)
      GetType(Control).GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, New Object() {eventArgs})
    End Sub

    ''' <summary>
    '''  Windows Forms wants a single-threaded apartment; the test runner's threads are not.
    ''' </summary>
    Private Shared Sub RunOnStaThread(ByVal body As ThreadStart)
      Dim failure As Exception = Nothing
      Dim thread As New Thread(Sub()
                                 Try
                                   body()
                                 Catch ex As Exception
                                   failure = ex
                                 End Try
                               End Sub)
      thread.SetApartmentState(ApartmentState.STA)
      thread.Start()
      thread.Join()
      If failure IsNot Nothing Then
        ExceptionDispatchInfo.Capture(failure).Throw()
      End If
    End Sub

  End Class

End Namespace
