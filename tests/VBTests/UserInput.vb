Imports System.Drawing
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

Namespace ComponentOwl.BetterListView.Samples.VB.Tests

  ''' <summary>
  '''  Sends a user's mouse and keyboard input to a control through its own On... handlers, as Windows Forms does,
  '''  and runs a test body on a single-threaded apartment thread.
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

    Public Sub Key(ByVal control As Control, ByVal keyData As Keys)
      Raise(control, "OnKeyDown", New KeyEventArgs(keyData))
      Raise(control, "OnKeyUp", New KeyEventArgs(keyData))
    End Sub

    Public Function Middle(ByVal rectangle As Rectangle) As Point
      Return New Point(rectangle.Left + rectangle.Width \ 2, rectangle.Top + rectangle.Height \ 2)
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
