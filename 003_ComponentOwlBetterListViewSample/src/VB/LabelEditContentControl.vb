' Builds a details-view list of people with name, birthdate and position columns, where both items
' and sub-items can be label-edited. The constructor fills the list and then wires two handlers.
' BetterListViewRequestEmbeddedControl picks the editor by sub-item index: a date picker for the
' birthdate and a fixed drop-down list for the position. BetterListViewAfterLabelEdit parses the
' edited date back into the sub-item's Key. CreateItem and PlayerPositionToString build the rows,
' and the same string conversion fills the combo box, so edited positions always match the text
' shown on creation.
Imports ComponentOwl.BetterListView
Imports ComponentOwl.Samples

Namespace ComponentOwl.BetterListView.Samples.VB
  
  ''' <summary>
  '''  Label edit content control.
  ''' </summary>
  <System.ComponentModel.ToolboxItem(False)> _
  Partial Friend NotInheritable Class LabelEditContentControl
    Inherits System.Windows.Forms.UserControl
    
    ''' <summary>
    '''  Gets a given list view instance.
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
      
      'This call is required by the Windows Form Designer.
      InitializeComponent
      ' When the control is hosted by a designer, construction stops after InitializeComponent, so
      ' no columns, items or handlers are added.
      If (System.ComponentModel.LicenseManager.UsageMode = System.ComponentModel.LicenseUsageMode.Designtime) Then
        Return
      End If
      'Add any initialization after the InitializeComponent() call.
      Me.listView.BeginUpdate
      Me.listView.Columns.AddRange(New BetterListViewColumnHeader() {New BetterListViewColumnHeader("Name", 128), New BetterListViewColumnHeader("Birthdate", 160), New BetterListViewColumnHeader("Position", 128)})
      Dim column As BetterListViewColumnHeader
      ' Every header, not just the sortable date column, is made clickable.
      For Each column In Me.listView.Columns
        column.Style = BetterListViewColumnHeaderStyle.Clickable
      Next
      ' Birthdate sub-items carry their DateTime in Key, set in CreateItem and refreshed in
      ' BetterListViewAfterLabelEdit, alongside this column's Generic sort method.
      Me.listView.Columns(1).SortMethod = BetterListViewSortMethod.Generic
      Me.listView.Items.AddRange(New BetterListViewItem() {Me.CreateItem("Ondřej Pavelec", 1978, 8, 31, PlayerPosition.Goaltender), Me.CreateItem("Jan Hejda", 1978, 6, 18, PlayerPosition.Defenceman), Me.CreateItem("Petr Čajánek", 1975, 8, 18, PlayerPosition.RightWing), Me.CreateItem("Roman Červenka", 1985, 12, 10, PlayerPosition.Centre), Me.CreateItem("Patrik Eliáš", 1976, 4, 13, PlayerPosition.LeftWing), Me.CreateItem("Tomáš Rolinek", 1980, 2, 17, PlayerPosition.Forward)})
      Me.listView.Font = WinFormsUtils.CreateFont
      Me.listView.FullRowSelect = True
      ' Both modes open an edit control for every item and sub-item; sub-item editors are supplied
      ' by the RequestEmbeddedControl handler below.
      Me.listView.LabelEditModeItems = BetterListViewLabelEditMode.EditControlAllItems
      Me.listView.LabelEditModeSubItems = BetterListViewLabelEditMode.EditControlAllSubItems
      Me.listView.Parent = Me
      Me.listView.View = BetterListViewView.Details
      Me.listView.EndUpdate
      ' Handlers are attached after EndUpdate, so they see only user edits, not the initial
      ' population.
      AddHandler Me.listView.AfterLabelEdit, New BetterListViewLabelEditEventHandler(AddressOf Me.BetterListViewAfterLabelEdit)
      AddHandler Me.listView.RequestEmbeddedControl, New BetterListViewRequestEmbeddedControlEventHandler(AddressOf Me.BetterListViewRequestEmbeddedControl)
    End Sub
    
    ''' <summary>
    '''  Converts enumeration of PlayerPosition type to string.
    ''' </summary>
    Private Shared Function PlayerPositionToString(ByVal position As PlayerPosition) As String
      ' Each of the six named positions has a label; any other value throws, which would also
      ' surface from CreateItem and from filling the combo box.
      Select Case position
        Case PlayerPosition.Centre
          Return "Centre"
        Case PlayerPosition.Defenceman
          Return "Defenceman"
        Case PlayerPosition.Forward
          Return "Forward"
        Case PlayerPosition.Goaltender
          Return "Goaltender"
        Case PlayerPosition.LeftWing
          Return "Left wing"
        Case PlayerPosition.RightWing
          Return "Right wing"
        Case Else
          Throw New System.ApplicationException(String.Format("Unknown player position: '{0}'.", position))
      End Select
    End Function
    
    ''' <summary>
    '''  A request embedded control event handler.
    ''' </summary>
    Private Function BetterListViewRequestEmbeddedControl(ByVal sender As Object, ByVal eventArgs As BetterListViewRequestEmbeddedControlEventArgs) As IBetterListViewEmbeddedControl
      ' Index 1 is the birthdate column and index 2 the position column; any other index falls
      ' through to the exception at the end.
      If (eventArgs.SubItem.Index = 1) Then
        'Request DateTimePicker embedded control.
        Return New BetterListViewDateTimePickerEmbeddedControl
      ElseIf (eventArgs.SubItem.Index = 2) Then
        'Request combo box embedded control.
        Dim comboBox As New BetterListViewComboBoxEmbeddedControl
        Dim position As PlayerPosition
        comboBox.BeginUpdate
        ' Adds one entry per PlayerPosition value, in the order Enum.GetValues returns them, using
        ' the same text as the grid cells.
        For Each position In System.Enum.GetValues(GetType(PlayerPosition))
          comboBox.Items.Add(PlayerPositionToString(position))
        Next
        ' DropDownList forbids free typing, so a committed position label is always one of the
        ' PlayerPositionToString strings.
        comboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        comboBox.EndUpdate
        Return comboBox
      End If
      Throw New System.ApplicationException("Request embedded control for unsupported column.")
    End Function
    
    ''' <summary>
    '''  A Label editing completed event handler.
    ''' </summary>
    Private Sub BetterListViewAfterLabelEdit(ByVal sender As Object, ByVal eventArgs As BetterListViewLabelEditEventArgs)
      Dim subItem As BetterListViewSubItem = eventArgs.SubItem
      If (subItem.Index = 1) Then
        ' Only the date column needs its Key refreshed; DateTime.Parse reads the label with the
        ' current culture, the same culture ToShortDateString used. Text it cannot parse raises a
        ' FormatException here.
        subItem.Key = DateTime.Parse(eventArgs.Label)
      End If
    End Sub
    
    ''' <summary>
    '''  Creates new item.
    ''' </summary>
    Private Function CreateItem(ByVal name As String, ByVal year As Integer, ByVal month As Integer, ByVal day As Integer, ByVal position As PlayerPosition) As BetterListViewItem
      Dim item As New BetterListViewItem(name)
      ' The DateTime constructor throws for an impossible date such as month 13.
      Dim dt As DateTime = New DateTime(year, month, day)
      Dim subDate As New BetterListViewSubItem(dt.ToShortDateString)
      subDate.AlignHorizontal = TextAlignmentHorizontal.Center
      ' Key keeps the real date beside the culture-formatted text, so the value survives
      ' independent of display format.
      subDate.Key = dt
      Dim subPosition As New BetterListViewSubItem(PlayerPositionToString(position))
      subPosition.AlignHorizontal = TextAlignmentHorizontal.Center
      item.SubItems.AddRange(New BetterListViewSubItem() {subDate, subPosition})
      Return item
    End Function
  End Class
  
End Namespace
