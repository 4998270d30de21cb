Imports System.Drawing
Imports Xunit

Namespace ComponentOwl.BetterListView.Samples.VB.Tests

  ''' <summary>
  '''  The Visual Basic samples whose cells a user edits (Label Edit, Embedded Controls), each in a form as the
  '''  gallery shows it.
  ''' </summary>
  Public Class EditingTests

    ''' <summary>
    '''  The editor the list shows (none: Nothing); the scroll bar is no editor.
    ''' </summary>
    Private Shared Function Editor(Of T As Control)(ByVal listView As BetterListView) As T
      Return listView.Controls.OfType(Of T)().SingleOrDefault(Function(control) control.Visible AndAlso Not TypeOf control Is ScrollBar)
    End Function

    Private Shared Sub ClickCell(ByVal listView As BetterListView, ByVal item As BetterListViewItem, ByVal column As Integer)
      Click(listView, Middle(item.Bounds.SubItemBounds(column).BoundsText))
    End Sub

    ''' <summary>
    '''  The name in a text box, the birthdate in a date picker (its key kept by the sample's handler), the
    '''  position in a combo box that refuses a position not in the sample's list.
    ''' </summary>
    <Fact()> _
    Public Sub LabelEditEditsNamesDatesAndListedPositions()
      RunOnStaThread(AddressOf EditPlayer)
    End Sub

    Private Shared Sub EditPlayer()
      Dim sample As New LabelEditSampleControl()
      Dim listView = CType(sample.Component, BetterListView)
      Using ShowSample(sample, sample.Size)
        Dim player As BetterListViewItem = listView.Items(1)

        ClickCell(listView, player, 0)
        Key(listView, Keys.F2)
        Dim textBox = Editor(Of TextBox)(listView)
        Assert.Equal("Jan Hejda", textBox.Text)
        textBox.Text = "Jan Hejda Jr."
        Key(textBox, Keys.Enter)
        Assert.Null(Editor(Of TextBox)(listView))
        Assert.Equal("Jan Hejda Jr.", player.Text)

        ClickCell(listView, player, 1)
        Key(listView, Keys.F2)
        Dim picker = Editor(Of DateTimePicker)(listView)
        Dim birthdate As New DateTime(1979, 1, 2)
        picker.Value = birthdate
        Key(picker, Keys.Enter)
        Assert.Equal(birthdate.ToShortDateString(), player.SubItems(1).Text)
        Assert.Equal(birthdate, player.SubItems(1).Key)

        Key(listView, Keys.F2)
        Key(Editor(Of DateTimePicker)(listView), Keys.Right)
        Dim comboBox = Editor(Of ComboBox)(listView)
        Assert.Equal("Defenceman", comboBox.Text)
        comboBox.Text = "Striker"
        Key(comboBox, Keys.Enter)
        Assert.Equal("Defenceman", player.SubItems(2).Text)
      End Using
    End Sub

    ''' <summary>
    '''  The origin cell takes the origin chosen in its combo box; Escape in the next cell's date picker leaves the
    '''  date.
    ''' </summary>
    <Fact()> _
    Public Sub EmbeddedComboBoxSetsTheOrigin()
      RunOnStaThread(AddressOf EditOrigin)
    End Sub

    Private Shared Sub EditOrigin()
      Dim sample As New EmbeddedControlSampleControl()
      Dim listView = CType(sample.Component, BetterListView)
      Using ShowSample(sample, sample.Size)
        Dim yunnan As BetterListViewItem = listView.Items(5)
        Dim harvested As String = yunnan.SubItems(3).Text

        ClickCell(listView, yunnan, 2)
        Key(listView, Keys.F2)
        Dim comboBox = Editor(Of ComboBox)(listView)
        Assert.Equal(New String() {"China", "India", "Sri Lanka"}, comboBox.Items.Cast(Of String)().ToArray())
        Assert.Equal("China", comboBox.Text)
        comboBox.SelectedItem = "India"
        Key(comboBox, Keys.Enter)
        Assert.Null(Editor(Of ComboBox)(listView))
        Assert.Equal("India", yunnan.SubItems(2).Text)

        Key(listView, Keys.F2)
        Key(Editor(Of ComboBox)(listView), Keys.Right)
        Dim picker = Editor(Of DateTimePicker)(listView)
        picker.Value = New DateTime(2012, 2, 2)
        Key(picker, Keys.Escape)
        Assert.Null(Editor(Of DateTimePicker)(listView))
        Assert.Equal("India", yunnan.SubItems(2).Text)
        Assert.Equal(harvested, yunnan.SubItems(3).Text)
      End Using
    End Sub

  End Class

End Namespace
