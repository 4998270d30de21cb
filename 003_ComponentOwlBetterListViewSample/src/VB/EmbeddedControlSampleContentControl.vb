Imports ComponentOwl.BetterListView
Imports ComponentOwl.Samples

Namespace ComponentOwl.BetterListView.Samples.VB

  ''' <summary>
  '''  A table of teas whose cells are edited by embedded controls: the grade by TeaGradeControl,
  '''  the origin by a combo box and the harvest date by a date picker.
  ''' </summary>
  <System.ComponentModel.ToolboxItem(False)> _
  Partial Friend NotInheritable Class EmbeddedControlSampleContentControl
    Inherits System.Windows.Forms.UserControl

    Private Shared ReadOnly Origins As String() = {"China", "India", "Sri Lanka"}

    ''' <summary>
    '''  Gets the list view.
    ''' </summary>
    Public ReadOnly Property ListViewControl() As BetterListView
      Get
        Return listView
      End Get
    End Property

    ''' <summary>
    '''  Standard constructor.
    ''' </summary>
    Public Sub New()
      InitializeComponent
      If (System.ComponentModel.LicenseManager.UsageMode = System.ComponentModel.LicenseUsageMode.Designtime) Then
        Return
      End If
      Me.listView.BeginUpdate
      ' The editor handler tells columns by sub-item index: 1 grade, 2 origin, 3 harvest date. The
      ' grade column is as wide as TeaGradeControl, which the list does not widen past the cell.
      Me.listView.Columns.AddRange(New BetterListViewColumnHeader() {New BetterListViewColumnHeader("Tea", 144), New BetterListViewColumnHeader("Grade", 96), New BetterListViewColumnHeader("Origin", 96), New BetterListViewColumnHeader("Harvested", 112)})
      Me.listView.Items.AddRange(New BetterListViewItem() { _
        Me.CreateItem("Darjeeling", TeaGrade.Tippy Or TeaGrade.Golden Or TeaGrade.Flowery Or TeaGrade.Orange Or TeaGrade.Pekoe, "India", 2011, 4, 12), _
        Me.CreateItem("Assam", TeaGrade.Golden Or TeaGrade.Flowery Or TeaGrade.Orange Or TeaGrade.Pekoe, "India", 2011, 6, 3), _
        Me.CreateItem("Nilgiri", TeaGrade.Flowery Or TeaGrade.Orange Or TeaGrade.Pekoe, "India", 2011, 1, 20), _
        Me.CreateItem("Uva", TeaGrade.Orange Or TeaGrade.Pekoe, "Sri Lanka", 2011, 8, 9), _
        Me.CreateItem("Keemun", TeaGrade.Finest, "China", 2011, 5, 1), _
        Me.CreateItem("Yunnan", TeaGrade.Unknown, "China", 2011, 3, 28)})
      Me.listView.Font = WinFormsUtils.CreateFont
      Me.listView.FullRowSelect = True
      Me.listView.LabelEditModeItems = BetterListViewLabelEditMode.Text
      Me.listView.LabelEditModeSubItems = BetterListViewLabelEditMode.CustomControl
      Me.listView.View = BetterListViewView.Details
      Me.listView.EndUpdate
      AddHandler Me.listView.RequestEmbeddedControl, New BetterListViewRequestEmbeddedControlEventHandler(AddressOf Me.BetterListViewRequestEmbeddedControl)
    End Sub

    ''' <summary>
    '''  Returns the editor for the cell being edited.
    ''' </summary>
    Private Function BetterListViewRequestEmbeddedControl(ByVal sender As Object, ByVal eventArgs As BetterListViewRequestEmbeddedControlEventArgs) As IBetterListViewEmbeddedControl
      Select Case eventArgs.SubItem.Index
        Case 1
          Return New TeaGradeControl
        Case 2
          Dim comboBox As New BetterListViewComboBoxEmbeddedControl
          comboBox.BeginUpdate
          comboBox.Items.AddRange(Origins)
          comboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
          comboBox.EndUpdate
          Return comboBox
        Case 3
          Return New BetterListViewDateTimePickerEmbeddedControl
      End Select
      Return Nothing
    End Function

    ''' <summary>
    '''  Creates an item; the grade cell keeps its TeaGrade in Tag, where TeaGradeControl reads it.
    ''' </summary>
    Private Function CreateItem(ByVal name As String, ByVal grade As TeaGrade, ByVal origin As String, ByVal year As Integer, ByVal month As Integer, ByVal day As Integer) As BetterListViewItem
      Dim item As New BetterListViewItem(name)
      Dim subGrade As New BetterListViewSubItem(TeaGradeControl.TeaGradeToString(grade))
      subGrade.Tag = grade
      Dim subDate As New BetterListViewSubItem(New DateTime(year, month, day).ToShortDateString)
      item.SubItems.AddRange(New BetterListViewSubItem() {subGrade, New BetterListViewSubItem(origin), subDate})
      Return item
    End Function

  End Class

End Namespace
