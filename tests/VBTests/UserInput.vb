Imports System.Drawing
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports ComponentOwl.Samples

Namespace ComponentOwl.BetterListView.Samples.VB.Tests

  ''' <summary>
  '''  Sends a user's mouse and keyboard input to a control through its own On... handlers, as Windows Forms does,
  '''  shows a sample in a form and runs a test body on a single-threaded apartment thread.
  ''' </summary>
  Friend Module UserInput

    Private Sub Raise(ByVal control As Control, ByVal handler As String, ByVal eventArgs As Object)
      GetType(Control).GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, New Object() {eventArgs})
    End Sub

    Public Sub Click(ByVal control As Control, ByVal location As Point, Optional ByVal button As MouseButtons = MouseButtons.Left)
      Dim args As New MouseEventArgs(button, 1, location.X, location.Y, 0)
      Raise(control, "OnMouseDown", args)
      Raise(control, "OnMouseUp", args)
      Raise(control, "OnClick", args)
      Raise(control, "OnMouseClick", args)
    End Sub

    ''' <summary>
    '''  A double click with the left button; the pointer is put there meanwhile, as handlers read Control.MousePosition.
    ''' </summary>
    Public Sub DoubleClick(ByVal control As Control, ByVal location As Point)
      Dim pointer As Point = Cursor.Position
      If control.IsHandleCreated Then
        Cursor.Position = control.PointToScreen(location)
      End If
      Click(control, location)
      Dim args As New MouseEventArgs(MouseButtons.Left, 2, location.X, location.Y, 0)
      Raise(control, "OnMouseDown", args)
      Raise(control, "OnDoubleClick", args)
      Raise(control, "OnMouseDoubleClick", args)
      Raise(control, "OnMouseUp", args)
      ' The pointer goes back, so that it hovers nothing of the tests that follow.
      Cursor.Position = pointer
    End Sub

    ''' <summary>
    '''  A drag with the left button from one point of the control to another: down, moves, up.
    ''' </summary>
    Public Sub Drag(ByVal control As Control, ByVal startPoint As Point, ByVal endPoint As Point)
      Raise(control, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, startPoint.X, startPoint.Y, 0))
      Const steps As Integer = 4
      For i As Integer = 1 To steps
        Dim point As New Point(startPoint.X + (endPoint.X - startPoint.X) * i \ steps, startPoint.Y + (endPoint.Y - startPoint.Y) * i \ steps)
        Raise(control, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, point.X, point.Y, 0))
      Next
      Raise(control, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, endPoint.X, endPoint.Y, 0))
    End Sub

    Public Sub Key(ByVal control As Control, ByVal keyData As Keys)
      Raise(control, "OnKeyDown", New KeyEventArgs(keyData))
      Raise(control, "OnKeyUp", New KeyEventArgs(keyData))
    End Sub

    Public Function Middle(ByVal rectangle As Rectangle) As Point
      Return New Point(rectangle.Left + rectangle.Width \ 2, rectangle.Top + rectangle.Height \ 2)
    End Function

    ''' <summary>
    '''  The sample's content (else its list view) at the given size, its options panel beside it, in a form on the screen.
    ''' </summary>
    Public Function ShowSample(ByVal sample As SampleControl, ByVal size As Size) As Form
      Dim form As New Form() With {.ClientSize = New Size(size.Width + 280, size.Height), .StartPosition = FormStartPosition.Manual, .Location = Point.Empty}
      Dim content As Control = If(sample.ContentControl, sample.Component)
      content.Bounds = New Rectangle(Point.Empty, size)
      form.Controls.Add(content)
      If sample.OptionsControl IsNot Nothing Then
        sample.OptionsControl.Location = New Point(size.Width + 8, 0)
        form.Controls.Add(sample.OptionsControl)
      End If
      form.Show()
      Application.DoEvents()
      Return form
    End Function

    Public Function Texts(ByVal items As IEnumerable(Of BetterListViewItem)) As String()
      Return items.Select(Function(item) item.Text).ToArray()
    End Function

    ''' <summary>
    '''  Windows Forms wants a single-threaded apartment; the test runner's threads are not.
    ''' </summary>
    Public Sub RunOnStaThread(ByVal body As ThreadStart)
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

  End Module

End Namespace
