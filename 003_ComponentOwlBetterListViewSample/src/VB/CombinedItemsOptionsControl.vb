' Lets the user switch a BetterListView between combined items and separately selectable child
' items, and turn grid lines on or off, through two check boxes. The list-view constructor stores
' the list, sets the defaults while isUpdating suppresses the handlers, then applies them once
' with UpdateView; any later check change reapplies both settings.
Namespace ComponentOwl.BetterListView.Samples.VB
   ''' <summary>
   ''' Options for the combined items sample.
   ''' </summary>
   <System.ComponentModel.ToolboxItem(False)> _
   Partial Friend NotInheritable Class CombinedItemsOptionsControl

      Private Const DefaultCombineItems As Boolean = True
      Private Const DefaultShowGridLines As Boolean = False

      Private ReadOnly listView As BetterListView
      Private ReadOnly isUpdating As Boolean

      Private Property CurrentCombineItems As Boolean
         Get
            Return checkBoxCombineItems.Checked
         End Get
         Set(value As Boolean)
            checkBoxCombineItems.Checked = value
         End Set
      End Property

      Private Property CurrentShowGridLines As Boolean
         Get
            Return checkBoxShowGridLines.Checked
         End Get
         Set(value As Boolean)
            checkBoxShowGridLines.Checked = value
         End Set
      End Property

      ''' <summary>
      ''' Initializes a new instance of the <see cref="CombinedItemsOptionsControl"/> class.
      ''' </summary>
      Public Sub New()
         InitializeComponent()
      End Sub

      ''' <summary>
      ''' Initializes a new instance of the <see cref="CombinedItemsOptionsControl"/> class.
      ''' </summary>
      ''' <param name="listView">The list view to control.</param>
      Public Sub New(listView As BetterListView)
         Me.listView = listView

         InitializeComponent()

         isUpdating = True

         CurrentCombineItems = DefaultCombineItems
         CurrentShowGridLines = DefaultShowGridLines

         isUpdating = False

         ' Applies the defaults once, since the handlers returned early while they were set.
         UpdateView()
      End Sub

      Private Sub CheckBoxCheckedChanged(sender As Object, e As EventArgs) Handles checkBoxCombineItems.CheckedChanged, checkBoxShowGridLines.CheckedChanged
         If isUpdating Then
            Return
         End If

         UpdateView()
      End Sub

      Private Sub UpdateView()
         listView.BeginUpdate()

         ' Combining is the inverse of child selection: with Combine Items checked, which is the
         ' default, AllowSelectChildItems is False on each item.
         Dim allowSelectChildItems As Boolean = Not CurrentCombineItems

         ' Only the top-level items in listView.Items are visited.
         For Each item As BetterListViewItem In listView.Items
            item.AllowSelectChildItems = allowSelectChildItems
         Next item

         ' Grid lines are either the full Grid or None.
         listView.GridLines = If(CurrentShowGridLines, BetterListViewGridLines.Grid, BetterListViewGridLines.None)

         listView.EndUpdate()
      End Sub

   End Class
End Namespace
