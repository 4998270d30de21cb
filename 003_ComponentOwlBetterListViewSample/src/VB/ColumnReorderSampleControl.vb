' Builds a details-view BetterListView of six audio tracks in five sortable columns and attaches a
' ColumnReorderOptionsControl that changes column reordering and header behaviour on it. Each row
' comes from one semicolon-separated string, and the track and duration columns also get numeric
' keys and their own alignment.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Imports ComponentOwl.Samples

Namespace ComponentOwl.BetterListView.Samples.VB
   ''' <summary>
   ''' Demonstrates simple user interface that can be used to reorder columns.
   ''' </summary>
   <System.ComponentModel.ToolboxItem(False)> _
   <SampleControl("Column Reordering", "Main features", _
      "Automatic and custom column header reordering.")> _
   Friend NotInheritable Class ColumnReorderSampleControl
      Inherits SampleControl

      ''' <summary>
      ''' Initializes a new instance of the <see cref="ColumnReorderSampleControl"/> class.
      ''' </summary>
      Public Sub New()
         MyBase.New(640, 256, False)

         Dim listView As New BetterListView

         listView.BeginUpdate()

         With listView.Columns
            .AddRange(New BetterListViewColumnHeader() _
                      {New BetterListViewColumnHeader("Artist", 128), _
                       New BetterListViewColumnHeader("Track", 64), _
                       New BetterListViewColumnHeader("Title", 128), _
                       New BetterListViewColumnHeader("Duration", 64), _
                       New BetterListViewColumnHeader("Album Name", 160)})
         End With

         ' Makes every header sortable at the start; the options control later resets the style
         ' from its own check box.
         For Each column As BetterListViewColumnHeader In listView.Columns
            column.Style = BetterListViewColumnHeaderStyle.Sortable
         Next column

         ' Each string splits into five fields in column order: artist, track, title, duration,
         ' album; a ';' inside a field would shift every later field.
         Dim audioTracksData() As String = _
           {"Dido;11;See The Sun;10:37;Life for Rent", _
            "Amethystium;04;Autumn Interlude;5:54;Emblem (Selected Pieces)", _
            "Boney M;03;Rasputin;5:55;The Best Of", _
            "Dashboard Confessional;09;Carve Your Heart;3:42;A Mark, A Mission, A Brand, A Scar", _
            "Deep Forest;05;Deep Folk Song;2:27;Made in Japan", _
            "Delerium;06;Tectonic Shift;7:12;Nuages Du Monde"}

         With listView.Items
            .AddRange(New BetterListViewItem() _
                      {New BetterListViewItem(audioTracksData(0).Split(";"c)), _
                       New BetterListViewItem(audioTracksData(1).Split(";"c)), _
                       New BetterListViewItem(audioTracksData(2).Split(";"c)), _
                       New BetterListViewItem(audioTracksData(3).Split(";"c)), _
                       New BetterListViewItem(audioTracksData(4).Split(";"c)), _
                       New BetterListViewItem(audioTracksData(5).Split(";"c))})
         End With

         ' Track keys hold the track number as an integer, e.g. "04" becomes 4, so the column
         ' carries a number rather than text with a leading zero.
         listView.Items(0).SubItems(1).Key = 11
         listView.Items(1).SubItems(1).Key = 4
         listView.Items(2).SubItems(1).Key = 3

         listView.Items(3).SubItems(1).Key = 9
         listView.Items(4).SubItems(1).Key = 5

         listView.Items(5).SubItems(1).Key = 6

         ' Duration keys are total seconds, e.g. "10:37" gives 10 × 60 + 37 = 637 and "2:27" gives
         ' 147, so 10:37 ranks above 2:27, where the text alone would place it first.
         listView.Items(0).SubItems(3).Key = 637
         listView.Items(1).SubItems(3).Key = 354
         listView.Items(2).SubItems(3).Key = 355

         listView.Items(3).SubItems(3).Key = 222
         listView.Items(4).SubItems(3).Key = 147
         listView.Items(5).SubItems(3).Key = 432

         For Each item As BetterListViewItem In listView.Items
            ' Sub-item indexes 1 and 3 are the track and duration columns.
            item.SubItems(1).AlignHorizontal = TextAlignmentHorizontal.Centered
            item.SubItems(3).AlignHorizontal = TextAlignmentHorizontal.Far
         Next item

         listView.Font = WinFormsUtils.CreateFont(10.0F)

         listView.FullRowSelect = True

         ' Padding(8, 4, 4, 4) is left, top, right, bottom.
         listView.LayoutItemsDetailsColumns.TextPadding = New Padding(8, 4, 4, 4)

         listView.View = BetterListViewView.Details

         listView.EndUpdate()

         Me.SetControls(listView, Nothing, New ColumnReorderOptionsControl(listView))
      End Sub

   End Class
End Namespace
