' Keeps a set of option controls in sync with the column headers of a given BetterListView: a
' reorder-mode combo box and four check boxes are read through private properties, and every
' change reapplies all of them at once in UpdateView. The constructor that takes a list view fills
' the combo box with the reorder mode names, writes the defaults while isUpdating suppresses the
' change handlers, then applies them once. The parameterless constructor only builds the designer
' controls and leaves listView unset.
Namespace ComponentOwl.BetterListView.Samples.VB
   ''' <summary>
   ''' Options for the column reordering sample.
   ''' </summary>
   <System.ComponentModel.ToolboxItem(False)> _
   Partial Friend NotInheritable Class ColumnReorderOptionsControl

      Private Const DefaultColumnReorderMode As BetterListViewColumnReorderMode = BetterListViewColumnReorderMode.Enabled
      Private Const DefaultMakeColumnsClickable As Boolean = True
      Private Const DefaultAllowColumnResize As Boolean = True
      Private Const DefaultSetMinimumWidth As Boolean = False
      Private Const DefaultSetMaximumWidth As Boolean = False

      Private ReadOnly listView As BetterListView
      Private ReadOnly isUpdating As Boolean

      ''' <summary>
      ''' The combo index is cast straight to the enum, which holds only while the enum values run
      ''' 0, 1, 2... in the same order as the names added in the constructor.
      ''' </summary>
      Private Property CurrentColumnReorderMode As BetterListViewColumnReorderMode
         Get
            Return CType(comboBoxReorderMode.SelectedIndex, BetterListViewColumnReorderMode)
         End Get
         Set(value As BetterListViewColumnReorderMode)
            comboBoxReorderMode.SelectedIndex = CInt(value)
         End Set
      End Property

      Private Property CurrentMakeColumnsClickable As Boolean
         Get
            Return checkBoxMakeClickable.Checked
         End Get
         Set(value As Boolean)
            checkBoxMakeClickable.Checked = value
         End Set
      End Property

      Private Property CurrentAllowColumnResize As Boolean
         Get
            Return checkBoxAllowResize.Checked
         End Get
         Set(value As Boolean)
            checkBoxAllowResize.Checked = value
         End Set
      End Property

      Private Property CurrentSetMinimumWidth As Boolean
         Get
            Return checkBoxMinimumWidth.Checked
         End Get
         Set(value As Boolean)
            checkBoxMinimumWidth.Checked = value
         End Set
      End Property

      Private Property CurrentSetMaximumWidth As Boolean
         Get
            Return checkBoxMaximumWidth.Checked
         End Get
         Set(value As Boolean)
            checkBoxMaximumWidth.Checked = value
         End Set
      End Property

      ''' <summary>
      ''' Initializes a new instance of the <see cref="ColumnReorderOptionsControl"/> class.
      ''' </summary>
      Public Sub New()
         InitializeComponent()
      End Sub

      ''' <summary>
      ''' Initializes a new instance of the <see cref="ColumnReorderOptionsControl"/> class.
      ''' </summary>
      ''' <param name="listView">The list view to control.</param>
      Public Sub New(listView As BetterListView)
         ' Me.New() runs InitializeComponent first, so the combo box and check boxes exist before
         ' they are filled and set.
         Me.New()

         Me.listView = listView

         ' While this is True, setting the defaults below still raises SelectedIndexChanged and
         ' CheckedChanged, but the handlers return without calling UpdateView.
         isUpdating = True

         comboBoxReorderMode.BeginUpdate()

         For Each modeName As String In [Enum].GetNames(GetType(BetterListViewColumnReorderMode))
            comboBoxReorderMode.Items.Add(modeName)
         Next modeName

         comboBoxReorderMode.EndUpdate()

         CurrentColumnReorderMode = DefaultColumnReorderMode
         CurrentMakeColumnsClickable = DefaultMakeColumnsClickable
         CurrentAllowColumnResize = DefaultAllowColumnResize
         CurrentSetMinimumWidth = DefaultSetMinimumWidth
         CurrentSetMaximumWidth = DefaultSetMaximumWidth

         isUpdating = False

         ' One explicit update applies the defaults, since the handlers skipped them.
         UpdateView()
      End Sub

      Private Sub ComboBoxReorderModeOnSelectedIndexChanged(sender As Object, e As EventArgs) Handles comboBoxReorderMode.SelectedIndexChanged
         If isUpdating Then
            Return
         End If

         UpdateView()
      End Sub

      Private Sub CheckBoxOnCheckedChanged(sender As Object, e As EventArgs) Handles checkBoxMakeClickable.CheckedChanged, checkBoxAllowResize.CheckedChanged, checkBoxMinimumWidth.CheckedChanged, checkBoxMaximumWidth.CheckedChanged
         If isUpdating Then
            Return
         End If

         UpdateView()
      End Sub

      ''' <summary>
      ''' Reads every option and rewrites all columns, so the result does not depend on which
      ''' control changed.
      ''' </summary>
      Private Sub UpdateView()
         listView.BeginUpdate()

         listView.ColumnReorderMode = CurrentColumnReorderMode

         Dim allowResize As Boolean
         Dim makeClickable As Boolean = CurrentMakeColumnsClickable
         allowResize = CurrentAllowColumnResize
         Dim setMaximumWidth As Boolean
         Dim setMinimumWidth As Boolean = CurrentSetMinimumWidth
         setMaximumWidth = CurrentSetMaximumWidth

         For Each column As BetterListViewColumnHeader In listView.Columns
            column.AllowResize = allowResize
            column.Style = If(makeClickable, BetterListViewColumnHeaderStyle.Sortable, BetterListViewColumnHeaderStyle.Nonclickable)
            ' Unchecked limits fall back to 0 and Integer.MaxValue; with both boxes checked, each
            ' column can be sized only between 64 and 256.
            column.MinimumWidth = If(setMinimumWidth, 64, 0)
            column.MaximumWidth = If(setMaximumWidth, 256, Integer.MaxValue)
         Next column

         listView.EndUpdate()

         ' Width limits matter only while resizing is allowed, so their check boxes are disabled
         ' otherwise; their checked state is still written to the columns.
         checkBoxMinimumWidth.Enabled = allowResize
         checkBoxMaximumWidth.Enabled = allowResize
      End Sub

   End Class
End Namespace
