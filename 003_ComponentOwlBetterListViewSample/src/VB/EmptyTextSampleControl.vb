Imports System
Imports System.Drawing
Imports ComponentOwl.BetterListView
Imports ComponentOwl.Samples

Namespace ComponentOwl.BetterListView.Samples.VB

  <SampleControlAttribute("Empty Text", "Other features", "Displaying custom text in case there are no items present in the list.", SampleOptions.None)> _
  Friend NotInheritable Class EmptyTextSampleControl
    Inherits SampleControl
    Public Sub New()
      MyBase.New(320, 320, False)

      ' The font and color built here are used only by the empty text, so they style the message
      ' shown while the list holds no items.
      Dim font As Font = New Font("Tahoma", 16, FontStyle.Bold)
      Dim color As Color = Color.RoyalBlue

      Dim listView As BetterListView = New BetterListView()
      listView.BackColor = Color.White
      ' Docking with Fill makes the list take all of its container's space, so the empty text is
      ' drawn across the whole list area.
      listView.Dock = DockStyle.Fill
      ' No items are ever added, so this two-line text stays visible for the life of the sample.
      listView.EmptyText = New BetterListViewEmptyText("Items are not displayed," & System.Environment.NewLine & "so this text appears.", font, color)

      SetControls(listView, Nothing, Nothing)
    End Sub
  End Class

End Namespace
