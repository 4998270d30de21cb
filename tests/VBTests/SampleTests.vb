Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports ComponentOwl.Samples
Imports Xunit

Namespace ComponentOwl.BetterListView.Samples.VB.Tests

  ''' <summary>
  '''  One test per VB sample: the sample built as the gallery builds it, shown in a form, driven through its options
  '''  panel or by mouse and keyboard, and the list view checked for what the sample's code says.
  ''' </summary>
  Public Class SampleTests

#Region "Helpers"

    ''' <summary>
    '''  The control of that name anywhere below the parent.
    ''' </summary>
    Private Shared Function Named(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
      For Each child As Control In parent.Controls
        If child.Name = name AndAlso TypeOf child Is T Then
          Return CType(child, T)
        End If
        Dim found As T = Named(Of T)(child, name)
        If found IsNot Nothing Then
          Return found
        End If
      Next
      Return Nothing
    End Function

    ''' <summary>
    '''  The middle of the item's painted text.
    ''' </summary>
    Private Shared Function TextMiddle(ByVal item As BetterListViewItem, Optional ByVal subItemIndex As Integer = 0) As Point
      Return Middle(item.Bounds.SubItemBounds(subItemIndex).BoundsText)
    End Function

    Private Shared Function TextOf(ByVal item As BetterListViewItem, Optional ByVal subItemIndex As Integer = 0) As Rectangle
      Return item.Bounds.SubItemBounds(subItemIndex).BoundsText
    End Function

    ''' <summary>
    '''  The list view as it paints itself.
    ''' </summary>
    Private Shared Function Paint(ByVal listView As BetterListView) As Bitmap
      Dim bitmap As New Bitmap(listView.Width, listView.Height)
      Using graphics As Graphics = Graphics.FromImage(bitmap)
        GetType(Control).GetMethod("OnPaint", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(listView, New Object() {New PaintEventArgs(graphics, listView.ClientRectangle)})
      End Using
      Return bitmap
    End Function

    Private Shared Function CountPixels(ByVal bitmap As Bitmap, ByVal area As Rectangle, ByVal color As Color) As Integer
      Dim count As Integer = 0
      For y As Integer = Math.Max(0, area.Top) To Math.Min(bitmap.Height, area.Bottom) - 1
        For x As Integer = Math.Max(0, area.Left) To Math.Min(bitmap.Width, area.Right) - 1
          If bitmap.GetPixel(x, y).ToArgb() = color.ToArgb() Then
            count += 1
          End If
        Next
      Next
      Return count
    End Function

    ''' <summary>
    '''  Runs the message loop until the condition holds (or a few seconds have passed).
    ''' </summary>
    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
      Dim until As DateTime = DateTime.Now.AddSeconds(5)
      While Not condition() AndAlso DateTime.Now < until
        Application.DoEvents()
        Threading.Thread.Sleep(20)
      End While
    End Sub

#End Region

    <Fact()> _
    Public Sub BackgroundImageFollowsTheAlignmentLayoutAndOpacityOptions()
      RunOnStaThread(
        Sub()
          Dim sample As New BackgroundImageSampleControl()
          Dim listView = CType(sample.Component, BetterListView)
          Using ShowSample(sample, New Size(600, 500))
            Dim options = sample.OptionsControl
            Dim imageColor As Color = Color.FromArgb(224, 232, 240)
            Dim bottomRight As New Rectangle(440, 390, 150, 100)
            ' The image starts faint in the bottom right corner.
            Assert.Equal(ContentAlignment.BottomRight, listView.BackgroundImageAlignment)
            Assert.Equal(CByte(64), listView.BackgroundImageOpacity)

            ' Top left, at full strength: the image's colour fills the top left corner only.
            Click(Named(Of RadioButton)(options, "radioButtonAlignmentTopLeft"), New Point(5, 5))
            Named(Of TrackBar)(options, "trackBarOpacity").Value = 255
            Assert.Equal(ContentAlignment.TopLeft, listView.BackgroundImageAlignment)
            Assert.Equal(CByte(255), listView.BackgroundImageOpacity)
            Using bitmap = Paint(listView)
              Assert.Equal(0, CountPixels(bitmap, bottomRight, imageColor))
              Assert.True(CountPixels(bitmap, New Rectangle(5, 5, 250, 250), imageColor) > 10000)
            End Using

            ' Stretched, it reaches the bottom right corner as well.
            Named(Of ComboBox)(options, "comboBoxLayout").SelectedIndex = ImageLayout.Stretch
            Assert.Equal(ImageLayout.Stretch, listView.BackgroundImageLayout)
            Using bitmap = Paint(listView)
              Assert.True(CountPixels(bitmap, bottomRight, imageColor) > 10000)
            End Using
          End Using
        End Sub)
    End Sub

    <Fact()> _
    Public Sub ThreeStateCheckBoxesCycleAndFollowTheOptions()
      RunOnStaThread(
        Sub()
          Dim sample As New CheckBoxesSampleControl()
          Dim listView = CType(sample.Component, BetterListView)
          Using ShowSample(sample, New Size(400, 120))
            Dim options = sample.OptionsControl
            Dim fred = listView.Items(0)
            Dim rss = listView.Items(3)
            Dim changes As New List(Of String)
            AddHandler listView.ItemChecked, Sub(sender, e) changes.Add(e.Item.Text & ":" & e.NewCheckState.ToString())
            Assert.Equal(BetterListViewView.List, listView.View)
            ' List view: the items flow down, then on in the next column.
            Assert.True(listView.Items(5).Bounds.BoundsOuter.Left > fred.Bounds.BoundsOuter.Right)

            ' A click on the box goes checked, indeterminate, unchecked; the box is left of the text.
            Dim box As New Point(TextOf(fred).Left - 12, TextMiddle(fred).Y)
            For i As Integer = 1 To 3
              Click(listView, box)
            Next
            Assert.Equal(New String() {"fix Fred's tablet PC:Checked", "fix Fred's tablet PC:Indeterminate", "fix Fred's tablet PC:Unchecked"}, changes.ToArray())
            ' "Hide some check boxes": a click left of the fourth item's text changes nothing.
            Click(listView, New Point(TextOf(rss).Left - 12, TextMiddle(rss).Y))
            Assert.Equal(CheckState.Unchecked, rss.CheckState)

            ' Two-state boxes on every item, in Details view.
            Named(Of CheckBox)(options, "checkBoxThreeState").Checked = False
            Named(Of CheckBox)(options, "checkBoxHide").Checked = False
            Named(Of ComboBox)(options, "comboBoxView").SelectedIndex = BetterListViewView.Details
            Assert.Equal(BetterListViewCheckBoxes.TwoState, listView.CheckBoxes)
            Assert.Equal(BetterListViewView.Details, listView.View)
            Click(listView, New Point(TextOf(rss).Left - 12, TextMiddle(rss).Y))
            Click(listView, New Point(TextOf(rss).Left - 12, TextMiddle(rss).Y))
            Click(listView, New Point(TextOf(rss).Left - 12, TextMiddle(rss).Y))
            Assert.Equal(CheckState.Checked, rss.CheckState)
            ' Space toggles the focused item.
            Click(listView, TextMiddle(fred))
            Key(listView, Keys.Space)
            Assert.Equal(CheckState.Checked, fred.CheckState)
          End Using
        End Sub)
    End Sub

    <Fact()> _
    Public Sub CircularSelectionWrapsTheArrowKeysAndSkipsTheNote()
      RunOnStaThread(
        Sub()
          Dim sample As New CircularSelectionSampleControl()
          Dim listView = CType(sample.Component, BetterListView)
          Using ShowSample(sample, New Size(500, 400))
            Dim note = listView.Items(0)
            Dim first = listView.Groups(0).Items(0)
            Dim last = listView.Groups(1).Items(3)
            Click(listView, TextMiddle(note))
            Assert.Empty(listView.SelectedItems)

            Click(listView, TextMiddle(last))
            Key(listView, Keys.Down)
            Assert.Equal(New BetterListViewItem() {first}, listView.SelectedItems.ToArray())
            Key(listView, Keys.Up)
            Assert.Equal(New BetterListViewItem() {last}, listView.SelectedItems.ToArray())
            Key(listView, Keys.Up)
            Assert.Equal(New BetterListViewItem() {listView.Groups(1).Items(2)}, listView.SelectedItems.ToArray())
          End Using
        End Sub)
    End Sub

    <Fact()> _
    Public Sub CombinedItemsSelectAsOneAndFollowTheOptions()
      RunOnStaThread(
        Sub()
          Dim sample As New CombinedItemsSampleControl()
          Dim listView = CType(sample.Component, BetterListView)
          Using ShowSample(sample, New Size(512, 400))
            Dim options = sample.OptionsControl
            Dim watch = listView.Items(1)
            Dim availability = watch.ChildItems(1)
            Dim shoes = listView.Items(2)

            ' A click on a child selects its parent, whose selection covers the children.
            Click(listView, TextMiddle(availability))
            Assert.Equal(New BetterListViewItem() {watch}, listView.SelectedItems.ToArray())
            Assert.True(watch.Bounds.BoundsSelection.Contains(availability.Bounds.BoundsSelection))
            ' A double click expands the shoes (the sample's handler).
            DoubleClick(listView, TextMiddle(shoes))
            Assert.True(shoes.IsExpanded)
            Assert.Equal(New BetterListViewItem() {shoes}, listView.SelectedItems.ToArray())

            ' Not combined: the child is selected alone.
            Named(Of CheckBox)(options, "checkBoxCombineItems").Checked = False
            Click(listView, TextMiddle(availability))
            Assert.Equal(New BetterListViewItem() {availability}, listView.SelectedItems.ToArray())

            ' Grid lines are drawn under each row.
            Dim row = shoes.Bounds.BoundsSpacing
            Using bitmap = Paint(listView)
              Assert.Equal(0, CountPixels(bitmap, New Rectangle(300, row.Bottom - 1, 100, 1), SystemColors.ControlLight))
            End Using
            Named(Of CheckBox)(options, "checkBoxShowGridLines").Checked = True
            Assert.Equal(BetterListViewGridLines.Grid, listView.GridLines)
            Using bitmap = Paint(listView)
              Assert.Equal(100, CountPixels(bitmap, New Rectangle(300, row.Bottom - 1, 100, 1), SystemColors.ControlLight))
            End Using
          End Using
        End Sub)
    End Sub

    <Fact()> _
    Public Sub ContentAlignmentPlacesImagesAndTextsAsSet()
      RunOnStaThread(
        Sub()
          Dim sample As New ContentAlignmentSampleControl()
          Dim listView = CType(sample.Component, BetterListView)
          Using ShowSample(sample, New Size(640, 400))
            Dim before = listView.Groups(0).Items(1)
            Dim after = listView.Groups(0).Items(2)
            Dim topLeft = listView.Groups(1).Items(0)
            Dim middleCenter = listView.Groups(1).Items(1)
            Dim bottomRight = listView.Groups(1).Items(2)
            Dim imageColor As Color = Color.FromArgb(192, 192, 192)
            Using bitmap = Paint(listView)
              ' The image before the text sits beside it; the one below the text ("after") under it.
              Dim text = TextOf(before)
              Assert.True(CountPixels(bitmap, New Rectangle(text.Left - 24, text.Top, 20, text.Height), imageColor) > 20)
              text = TextOf(after)
              Assert.Equal(0, CountPixels(bitmap, New Rectangle(text.Left - 24, text.Top, 20, text.Height), imageColor))
              Assert.True(CountPixels(bitmap, New Rectangle(text.Left - 4, text.Bottom, 24, after.Bounds.BoundsOuter.Bottom - text.Bottom), imageColor) > 100)
            End Using
            ' Left, centred and right in the first column.
            Dim columnRight As Integer = listView.Columns(0).Width
            Assert.InRange(columnRight - TextOf(bottomRight).Right, 0, 8)
            Assert.InRange(TextOf(middleCenter).Left + TextOf(middleCenter).Right - TextOf(topLeft).Left - TextOf(bottomRight).Right, -4, 4)

            Click(listView, TextMiddle(middleCenter))
            Assert.Equal(New BetterListViewItem() {middleCenter}, listView.SelectedItems.ToArray())
          End Using
        End Sub)
    End Sub

    <Fact()> _
    Public Sub CustomItemHeightGivesEachRowItsHeight()
      RunOnStaThread(
        Sub()
          Dim sample As New CustomHeightSampleControl()
          Dim listView = CType(sample.Component, BetterListView)
          Using ShowSample(sample, New Size(400, 700))
            Assert.Equal(11, listView.SelectedItems.Count)
            For i As Integer = 1 To listView.Items.Count - 1
              Assert.Equal(listView.Items(i).CustomHeight, listView.Items(i).Bounds.BoundsOuter.Height)
            Next
            ' A click at the bottom of the 40 pixel row selects it.
            Dim row = listView.Items(5).Bounds.BoundsOuter
            Click(listView, New Point(row.Left + 20, row.Bottom - 2))
            Assert.Equal(New String() {"40  pixels"}, Texts(listView.SelectedItems))
            Key(listView, Keys.End)
            Assert.Equal(New String() {"65  pixels"}, Texts(listView.SelectedItems))
          End Using
        End Sub)
    End Sub

    <Fact()> _
    Public Sub EmptyTextIsPaintedWhileTheListIsEmpty()
      RunOnStaThread(
        Sub()
          Dim sample As New EmptyTextSampleControl()
          Dim listView = CType(sample.Component, BetterListView)
          Using ShowSample(sample, New Size(320, 320))
            Click(listView, New Point(160, 160))
            Key(listView, Keys.Down)
            Assert.Empty(listView.SelectedItems)
            Using bitmap = Paint(listView)
              Assert.True(CountPixels(bitmap, listView.ClientRectangle, Color.RoyalBlue) > 100)
            End Using
          End Using
        End Sub)
    End Sub

    <Fact()> _
    Public Sub FileExplorerBrowsesFoldersAndReloadsAChangedOne()
      RunOnStaThread(
        Sub()
          Dim root As String = Path.Combine(Path.GetTempPath(), "blv-vb-" & Guid.NewGuid().ToString("N").Substring(0, 8))
          Directory.CreateDirectory(Path.Combine(root, "alpha", "x", "deep"))
          Directory.CreateDirectory(Path.Combine(root, "alpha", "y"))
          Directory.CreateDirectory(Path.Combine(root, "beta"))
          File.WriteAllText(Path.Combine(root, "notes.txt"), "1234")
          Try
            Dim sample As New FileExplorerSampleControl()
            Dim files = CType(sample.Component, BetterListView)
            Using ShowSample(sample, New Size(760, 520))
              Dim folders = Named(Of BetterListView)(sample.ContentControl, "folderListView")

              ' The user walks the folder tree from the drive with the keyboard: Right expands, Down moves on.
              Dim current = folders.Items.Cast(Of BetterListViewItem)().Single(Function(item) item.Text = Path.GetPathRoot(root))
              Click(folders, TextMiddle(current))
              For Each stepName As String In root.Split(New Char() {Path.DirectorySeparatorChar}, StringSplitOptions.RemoveEmptyEntries)
                Key(folders, Keys.Right)
                For i As Integer = 1 To 500
                  If folders.SelectedItems(0).Text = stepName Then Exit For
                  Key(folders, Keys.Down)
                Next
                current = folders.SelectedItems(0)
                Assert.Equal(stepName, current.Text)
              Next
              ' The file list shows the folders first, then the files.
              Assert.Equal(New String() {"alpha", "beta"}, Texts(files.Items.Take(2)).OrderBy(Function(text) text).ToArray())
              Assert.Equal("notes.txt", files.Items(2).Text)

              ' Expanded, collapsed, a subfolder renamed on disk, expanded again: the tree shows the new name.
              Key(folders, Keys.Right)
              Key(folders, Keys.Right)
              Dim alpha = folders.SelectedItems(0)
              Assert.Equal(Path.Combine(root, "alpha"), CType(alpha, FolderListViewItem).FullPath)
              Assert.Equal(New String() {"x", "y"}, Texts(files.Items).OrderBy(Function(text) text).ToArray())
              Key(folders, Keys.Right)
              Key(folders, Keys.Left)
              Assert.False(alpha.IsExpanded)
              Directory.Move(Path.Combine(root, "alpha", "x"), Path.Combine(root, "alpha", "z"))
              Key(folders, Keys.Right)
              Assert.True(alpha.IsExpanded)
              Assert.Equal(New String() {"y", "z"}, Texts(alpha.ChildItems))
              ' Collapsing and expanding the folder above keeps alpha's subtree: z still holds its subfolder.
              Click(folders, TextMiddle(current))
              Key(folders, Keys.Left)
              Key(folders, Keys.Right)
              Assert.Equal(New String() {"deep"}, Texts(alpha.ChildItems(1).ChildItems))
              Click(folders, TextMiddle(alpha))

              ' A double click on a folder in the file list opens it there and in the tree.
              DoubleClick(files, TextMiddle(files.Items.Cast(Of BetterListViewItem)().Single(Function(item) item.Text = "y")))
              Assert.Empty(files.Items)
              Assert.Equal(Path.Combine(root, "alpha", "y"), CType(folders.SelectedItems(0), FolderListViewItem).FullPath)

              ' The view buttons switch the file list between List and Details.
              Click(Named(Of RadioButton)(sample.ContentControl, "radioButtonViewList"), New Point(5, 5))
              Assert.Equal(BetterListViewView.List, files.View)
              Click(Named(Of RadioButton)(sample.ContentControl, "radioButtonViewDetails"), New Point(5, 5))
              Assert.Equal(BetterListViewView.Details, files.View)

              ' A folder opened below a desktop folder (the home folder, which holds the test runner's .nuget) shows
              ' in the tree: the home folder expands.
              Key(folders, Keys.Home)
              Dim home = folders.Items(0).ChildItems.Cast(Of FolderListViewItem)().Single(Function(item) item.FullPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal))
              Click(folders, TextMiddle(home))
              DoubleClick(files, TextMiddle(files.Items.Cast(Of BetterListViewItem)().Single(Function(item) item.Text = ".nuget")))
              Assert.True(home.IsExpanded)
            End Using
          Finally
            Directory.Delete(root, True)
          End Try
        End Sub)
    End Sub

    <Fact()> _
    Public Sub ItemFormattingShowsTheFormattedTextsThatFollowExpansionAndTheOption()
      RunOnStaThread(
        Sub()
          Dim sample As New ItemFormatSampleControl()
          Dim listView = CType(sample.Component, BetterListView)
          Using ShowSample(sample, New Size(512, 256))
            Dim racquet = listView.Items(1)
            Dim stove = listView.Items(2)
            ' Collapsed: "(double-click to expand)" follows the name; the quantity is the sum with "pcs".
            Dim collapsedWidth As Integer = TextOf(racquet).Width
            Dim quantityWidth As Integer = TextOf(racquet, 1).Width
            DoubleClick(listView, TextMiddle(racquet))
            Assert.True(racquet.IsExpanded)
            Assert.True(TextOf(racquet).Width < collapsedWidth - 50)
            ' A child holds no items: a double-click on it adds no hint.
            Dim childWidth As Integer = TextOf(racquet.ChildItems(0)).Width
            DoubleClick(listView, TextMiddle(racquet.ChildItems(0)))
            Assert.Equal(childWidth, TextOf(racquet.ChildItems(0)).Width)

            ' Without formatting the texts are the plain ones: "0" for the products.
            Dim stoveWidth As Integer = TextOf(stove).Width
            Named(Of CheckBox)(sample.OptionsControl, "checkBoxFormat").Checked = False
            Assert.True(TextOf(stove).Width < stoveWidth - 50)
            Assert.True(TextOf(racquet, 1).Width < quantityWidth - 10)
            Assert.Equal("Acme Tennis Racquet", racquet.Text)
          End Using
        End Sub)
    End Sub

    <Fact()> _
    Public Sub ItemHierarchyFollowsTheIndentAndExpandButtonOptions()
      RunOnStaThread(
        Sub()
          Dim sample As New ItemHierarchySampleControl()
          Dim listView = CType(sample.Component, BetterListView)
          Using ShowSample(sample, New Size(480, 400))
            Dim options = sample.OptionsControl
            Dim documents = listView.Items(0)
            Dim alice = documents.ChildItems(0)
            Assert.Equal(16, TextOf(alice).Left - TextOf(documents).Left)

            Named(Of CheckBox)(options, "checkBoxCustomIndent").Checked = True
            Named(Of TrackBar)(options, "trackBarIndent").Value = 40
            Assert.Equal(40, listView.Indent)
            Assert.Equal(40, TextOf(alice).Left - TextOf(documents).Left)

            ' Without expand buttons the texts move left by the button's room; the keyboard still collapses.
            Dim left As Integer = TextOf(documents).Left
            Named(Of CheckBox)(options, "checkBoxExpandButtons").Checked = False
            Assert.False(listView.ShowItemExpandButtons)
            Assert.True(TextOf(documents).Left < left)
            Click(listView, TextMiddle(documents))
            Key(listView, Keys.Left)
            Assert.False(documents.IsExpanded)
            Assert.Null(alice.Bounds)
          End Using
        End Sub)
    End Sub

    <Fact()> _
    Public Sub LayoutPropertiesShapeTheThumbnailsAndTheirOutlines()
      RunOnStaThread(
        Sub()
          Dim sample As New LayoutSampleControl()
          Dim listView = CType(sample.Component, BetterListView)
          Using ShowSample(sample, New Size(720, 480))
            Dim layout = listView.LayoutItemsThumbnails
            Dim groupTexts As New List(Of Rectangle)
            AddHandler listView.DrawGroupBackground, Sub(sender, e) groupTexts.Add(e.GroupBounds.BoundsText)
            Using bitmap = Paint(listView)
              For Each item As BetterListViewItem In listView.Items
                Dim bounds = item.Bounds
                ' Inner padding between the frame and its content, outer padding around the frame.
                Dim inner = bounds.BoundsInner
                Dim padding = layout.ElementInnerPadding
                Assert.Equal(bounds.BoundsOuter, New Rectangle(inner.Left - padding.Left, inner.Top - padding.Top, inner.Width + padding.Horizontal, inner.Height + padding.Vertical))
                Assert.Equal(Rectangle.Inflate(bounds.BoundsOuter, layout.ElementOuterPadding.Width, layout.ElementOuterPadding.Height), bounds.BoundsSpacing)
              Next
              ' The sample outlines the spacing of each item and the text of each group.
              Dim spacing = listView.Items(0).Bounds.BoundsSpacing
              Assert.NotEqual(Color.White.ToArgb(), bitmap.GetPixel(spacing.Left, spacing.Top + spacing.Height \ 2).ToArgb())
              Assert.Equal(2, groupTexts.Count)
              Assert.NotEqual(Color.White.ToArgb(), bitmap.GetPixel(groupTexts(0).Left + 2, groupTexts(0).Top).ToArgb())
            End Using

            ' Resized narrower, fewer thumbnails fit in a row.
            Dim perRow As Func(Of Integer) = Function() listView.Groups(1).Items.Cast(Of BetterListViewItem)().Count(Function(item) item.Bounds.BoundsOuter.Top = listView.Groups(1).Items(0).Bounds.BoundsOuter.Top)
            Dim wide As Integer = perRow()
            listView.Width = 400
            Assert.True(perRow() < wide)
          End Using
        End Sub)
    End Sub

    <Fact()> _
    Public Sub LinksChangeTheCursorAndRaiseLinkClicked()
      RunOnStaThread(
        Sub()
          Dim sample As New LinksSampleControl()
          Dim listView = CType(sample.Component, LinkListView)
          Using form As Form = ShowSample(sample, New Size(480, 320))
            Dim createProfile = listView.Items(0)
            Dim anna = listView.Items(1)
            Dim url = anna.ChildItems(1)
            Dim move As Action(Of Point) = Sub(point) GetType(Control).GetMethod("OnMouseMove", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(listView, New Object() {New MouseEventArgs(MouseButtons.None, 0, point.X, point.Y, 0)})

            ' Over the link text the cursor is a hand and the link underlined; beside the text it is not.
            move(TextMiddle(createProfile))
            Assert.Equal(Cursors.Hand, listView.Cursor)
            Assert.True(createProfile.Font.Underline)
            move(New Point(listView.ClientSize.Width - 40, TextMiddle(createProfile).Y))
            Assert.Equal(Cursors.Default, listView.Cursor)
            Assert.False(createProfile.Font.Underline)
            ' The link among the children of the combined profile item.
            move(TextMiddle(url))
            Assert.Equal(Cursors.Hand, listView.Cursor)

            ' A click on it raises LinkClicked: the sample's message box comes up; the link is marked as visited.
            Dim message As String = Nothing
            Dim timer As New Timer() With {.Interval = 50}
            AddHandler timer.Tick,
              Sub()
                For Each open As Form In Application.OpenForms
                  If open IsNot form AndAlso open.Modal Then
                    Dim field = open.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                    message = If(field IsNot Nothing, CStr(field.GetValue(open)), open.Text)
                    timer.Stop()
                    open.Close()
                    Exit For
                  End If
                Next
              End Sub
            timer.Start()
            Click(listView, TextMiddle(url))
            timer.Dispose()
            Assert.Equal("Link clicked.", message)
            Assert.Equal(Color.BlueViolet, url.ForeColor)
            Assert.Empty(listView.SelectedItems)

            ' Elsewhere in the profile a click selects the whole profile, photo and children.
            move(TextMiddle(anna.ChildItems(0)))
            Click(listView, TextMiddle(anna.ChildItems(0)))
            Assert.Equal(New BetterListViewItem() {anna}, listView.SelectedItems.ToArray())
          End Using
        End Sub)
    End Sub

    <Fact()> _
    Public Sub MultiLineItemsGrowTheFocusedItem()
      RunOnStaThread(
        Sub()
          Dim sample As New MultiLineItemsSampleControl()
          Dim listView = CType(sample.Component, BetterListView)
          Using ShowSample(sample, New Size(640, 640))
            Dim jeffrey = listView.Groups(3).Items(0)
            Dim alexander = listView.Groups(3).Items(1)
            Dim compact As Integer = jeffrey.Bounds.BoundsOuter.Height
            Dim lineHeight As Integer = TextOf(jeffrey).Height
            ' The focused item shows its three lines (name, job, city), the others one.
            Click(listView, TextMiddle(jeffrey))
            Assert.InRange(TextOf(jeffrey).Height, 3 * lineHeight - 4, 3 * lineHeight)
            Assert.True(jeffrey.Bounds.BoundsOuter.Height > compact + lineHeight)
            Key(listView, Keys.Down)
            Assert.Equal(New BetterListViewItem() {alexander}, listView.SelectedItems.ToArray())
            Assert.Equal(lineHeight, TextOf(jeffrey).Height)
            Assert.InRange(TextOf(alexander).Height, 3 * lineHeight - 4, 3 * lineHeight)
            ' The sub-items of the wrapping row keep their own lines: two without wrapping, more with it.
            Dim wrapping = listView.Groups(1).Items(0)
            Assert.Equal(2 * lineHeight, TextOf(wrapping, 1).Height)
            Assert.True(TextOf(wrapping, 2).Height > 2 * lineHeight)
            ' The poem shows all its 11 lines.
            Assert.True(TextOf(listView.Groups(0).Items(0)).Height > 10 * lineHeight)
          End Using
        End Sub)
    End Sub

    <Fact()> _
    Public Sub NonselectableItemsAreSkippedByMouseAndKeyboard()
      RunOnStaThread(
        Sub()
          Dim sample As New NonselectableItemsSampleControl()
          Dim listView = CType(sample.Component, BetterListView)
          Using ShowSample(sample, New Size(480, 400))
            Dim denver = listView.Items(2)
            Dim brussels = listView.Items(3)
            Dim cancelled = denver.ChildItems(0)
            Dim airFrance = denver.ChildItems(1)
            Click(listView, TextMiddle(cancelled))
            Assert.Empty(listView.SelectedItems)
            Click(listView, TextMiddle(listView.Items(5)))
            Assert.Empty(listView.SelectedItems)

            ' Down from Air France skips nothing selectable: Brussels, then Scandinavian Airlines past the cancelled
            ' CityJet, and stays there (the separator and the last note cannot be selected).
            Click(listView, TextMiddle(airFrance))
            Key(listView, Keys.Down)
            Assert.Equal(New BetterListViewItem() {brussels}, listView.SelectedItems.ToArray())
            Key(listView, Keys.Down)
            Key(listView, Keys.Down)
            Assert.Equal(New String() {"Scandinavian Airlines #505"}, Texts(listView.SelectedItems))
            Key(listView, Keys.Up)
            Assert.Equal(New BetterListViewItem() {brussels}, listView.SelectedItems.ToArray())
            ' So narrow that the separator bar (16 px in on each side) has no width, the list still paints.
            listView.Width -= listView.Items(1).Bounds.BoundsOuter.Width - 4 * 8
            Paint(listView).Dispose()
          End Using
        End Sub)
    End Sub

    <Fact()> _
    Public Sub TextFormattingTrimsWrapsAndExplainsEachRow()
      RunOnStaThread(
        Sub()
          Dim sample As New TextSampleControl()
          Dim listView = CType(sample.Component, BetterListView)
          Using ShowSample(sample, New Size(640, 512))
            Dim trimming = listView.Groups(0)
            Dim secondColumnRight As Integer = listView.Columns(0).Width + listView.Columns(1).Width
            For Each item As BetterListViewItem In trimming
              Assert.True(TextOf(item, 1).Right <= secondColumnRight, item.Text)
            Next
            ' The trimmed texts end earlier than the cut one ("None").
            Assert.True(TextOf(trimming.Items(3), 1).Width <= TextOf(trimming.Items(0), 1).Width)
            ' "&Text" shows its ampersand only without the hotkey prefix.
            Dim hotkeys = listView.Groups(2)
            Assert.True(TextOf(hotkeys.Items(0), 1).Width > TextOf(hotkeys.Items(1), 1).Width)
            ' The wrapping rows take the lines of their own four-line limit: the wrapped one more.
            Dim wrapping = listView.Groups(1)
            Assert.True(wrapping.Items(1).Bounds.BoundsOuter.Height > wrapping.Items(0).Bounds.BoundsOuter.Height)

            ' Hovering a sample text brings up its row's explanation.
            Dim toolTipText As Func(Of String) = Function() CStr(GetType(BetterListView).GetProperty("ToolTipText", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(listView))
            GetType(Control).GetMethod("OnMouseMove", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(listView, New Object() {New MouseEventArgs(MouseButtons.None, 0, TextMiddle(trimming.Items(2), 1).X, TextMiddle(trimming.Items(2), 1).Y, 0)})
            WaitFor(Function() toolTipText() IsNot Nothing)
            Assert.Equal("See the example in second column:" & Environment.NewLine & "Text is trimmed to whole words.", toolTipText())

            ' A click anywhere in the row selects it (full row selection).
            Click(listView, New Point(secondColumnRight + 40, TextMiddle(trimming.Items(4)).Y))
            Assert.Equal(New BetterListViewItem() {trimming.Items(4)}, listView.SelectedItems.ToArray())
          End Using
        End Sub)
    End Sub

    <Fact()> _
    Public Sub ThumbnailsFlowInRowsAndFollowTheArrowKeys()
      RunOnStaThread(
        Sub()
          Dim sample As New ThumbnailsSampleControl()
          Dim listView = CType(sample.Component, BetterListView)
          Using ShowSample(sample, New Size(640, 512))
            Dim first = listView.Items(0)
            Dim second = listView.Items(1)
            Assert.Equal(BetterListViewView.Thumbnails, listView.View)
            ' Equal cells side by side (the image size is fixed, not taken from the images).
            Assert.Equal(first.Bounds.BoundsOuter.Top, second.Bounds.BoundsOuter.Top)
            Assert.True(second.Bounds.BoundsOuter.Left >= first.Bounds.BoundsOuter.Right)
            Assert.Equal(first.Bounds.BoundsOuter.Size, listView.Items(18).Bounds.BoundsOuter.Size)

            Click(listView, TextMiddle(first))
            Key(listView, Keys.Right)
            Assert.Equal(New BetterListViewItem() {second}, listView.SelectedItems.ToArray())
            Key(listView, Keys.Down)
            Dim below = listView.SelectedItems(0)
            Assert.True(below.Bounds.BoundsOuter.Top > second.Bounds.BoundsOuter.Bottom)
            Assert.InRange(below.Bounds.BoundsOuter.Left - second.Bounds.BoundsOuter.Left, -4, 4)
            Key(listView, Keys.End)
            Assert.Equal(New String() {"walk-06"}, Texts(listView.SelectedItems))
            Assert.True(listView.SelectedItems(0).Bounds.BoundsOuter.Bottom <= listView.ClientSize.Height)

            ' Ctrl+wheel down is one step smaller: 96 px, so the text moves up by 32. Control.ModifierKeys reads Mono's X11
            ' key state table.
            Dim textOffset As Integer = TextOf(first).Top - first.Bounds.BoundsOuter.Top
            Dim keyboard As Object = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
            Dim keyStates = CType(keyboard.GetType().GetField("key_state_table", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(keyboard), Byte())
            keyStates(Keys.ControlKey) = &H80
            Try
              GetType(Control).GetMethod("OnMouseWheel", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(listView, New Object() {New MouseEventArgs(MouseButtons.None, 0, 10, 10, -120)})
            Finally
              keyStates(Keys.ControlKey) = 0
            End Try
            Assert.Equal(textOffset - 32, TextOf(first).Top - first.Bounds.BoundsOuter.Top)
          End Using
        End Sub)
    End Sub

  End Class

End Namespace
