' Fills a BetterListView with an unselectable italic note item and two groups of four items, then
' turns on circular selection so keyboard navigation wraps from the last item to the first and
' back. The font created here is reused for the note and as the list font.
Imports System.Drawing
Imports System.Windows.Forms

Imports ComponentOwl.Samples

Namespace ComponentOwl.BetterListView.Samples.VB
   ''' <summary>
   ''' Demonstrates circular selection.
   ''' </summary>
   <SampleControl("Circular Selection", "Other features", _
      "How to keep selection jumping to the first item after reaching the last item and vice versa.")> _
   <System.ComponentModel.ToolboxItem(False)> _
   Friend NotInheritable Class CircularSelectionSampleControl
      Inherits SampleControl

      ''' <summary>
      ''' Initializes a new instance of the <see cref="CircularSelectionSampleControl"/> class.
      ''' </summary>
      Public Sub New()
         Dim mainFont As Font = WinFormsUtils.CreateFont(10.0F)
         Dim listView As New BetterListView

         listView.BeginUpdate()

         With listView.Items
            ' Selectable = False keeps the note from being selected; its text has three line
            ' breaks, which is why MaximumTextLines is raised to 4 below.
            Dim noteItem As New BetterListViewItem With {.Font = New Font(mainFont, FontStyle.Italic), _
                                                         .ForeColor = SystemColors.GrayText, _
                                                         .Selectable = False, _
                                                         .Text = String.Format("NOTE:{0}Press down arrow key while the last item is focused/selected{0}or{0}up arrow key while the first item is focused/selected.", Environment.NewLine)}
            .Add(noteItem)
         End With

         Dim groupSuffixes() As String = {"first", "second", "third", "fourth"}
         ' Only the first two suffixes name groups, while all four name items, e.g. part 0 gives
         ' "first group" holding "first item of the first group" through "fourth item of the first
         ' group".
         For part As Integer = 0 To 1
            Dim group As New BetterListViewGroup(groupSuffixes(part) & " group")
            For index As Integer = 0 To 3
               group.Items.Add(groupSuffixes(index) & " item of the " & group.Header)
            Next index

            listView.Groups.Add(group)
         Next part

         listView.AutoSizeItemsInDetailsView = True
         listView.Font = mainFont
         listView.CircularSelection = True
         listView.LayoutItemsCurrent.MaximumTextLines = 4
         ' The note item is in no group, so hiding the default group header shows it without a
         ' header above it.
         listView.ShowDefaultGroupHeader = False
         listView.ShowGroups = True

         listView.EndUpdate()

         Me.SetControls(listView, Nothing, Nothing)
      End Sub

   End Class
End Namespace
