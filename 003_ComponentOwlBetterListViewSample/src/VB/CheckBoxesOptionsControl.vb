' Lets the user switch a list view's view mode, choose two- or three-state check boxes, and hide
' or show the check boxes of two items, applying every change through UpdateView. An isUpdating
' flag makes the Handles-wired handlers return early while the constructor fills the view combo
' and applies the defaults. As a result, only the final UpdateView writes those defaults to the
' list view.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace ComponentOwl.BetterListView.Samples.VB
<ToolboxItem(False)> _
Partial Friend NotInheritable Class CheckBoxesOptionsControl
    Inherits UserControl
    Private Const DefaultView As BetterListViewView = BetterListViewView.List
    Private Const DefaultThreeState As Boolean = True
    Private Const DefaultHide As Boolean = True

    Private ReadOnly listView As BetterListView
    ''' <summary>
    ''' Assigned only inside the constructor, which VB allows for a ReadOnly field, and true only
    ''' while the defaults are being applied.
    ''' </summary>
    Private ReadOnly isUpdating As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(listView As BetterListView)
        Me.listView = listView

        InitializeComponent()

        Me.isUpdating = True
        Me.comboBoxView.BeginUpdate()
        For Each viewName As String In [Enum].GetNames(GetType(BetterListViewView))
            Me.comboBoxView.Items.Add(viewName)
        Next
        Me.comboBoxView.EndUpdate()
        Me.CurrentView = DefaultView
        Me.CurrentThreeState = DefaultThreeState
        Me.CurrentHide = DefaultHide
        Me.isUpdating = False

        Me.UpdateView()
    End Sub

#Region "Events"

    Private Sub ComboBoxViewOnSelectedIndexChanged(sender As Object, eventArgs As EventArgs) Handles comboBoxView.SelectedIndexChanged
        If Me.isUpdating Then
            Return
        End If
        Me.UpdateView()
    End Sub

    Private Sub CheckBoxThreesStateOnCheckedChanged(sender As Object, eventArgs As EventArgs) Handles checkBoxThreeState.CheckedChanged
        If Me.isUpdating Then
            Return
        End If
        Me.UpdateView()
    End Sub

    Private Sub CheckBoxHideOnCheckedChanged(sender As Object, eventArgs As EventArgs) Handles checkBoxHide.CheckedChanged
        If Me.isUpdating Then
            Return
        End If
        Me.UpdateView()
    End Sub

#End Region

#Region "Update"

    Private Sub UpdateView()
        Me.listView.BeginUpdate()

        Me.listView.View = Me.CurrentView
        Me.listView.CheckBoxes = If(Me.CurrentThreeState, BetterListViewCheckBoxes.ThreeState, BetterListViewCheckBoxes.TwoState)

        ' Requires the list view to hold at least five items; the fourth and fifth (indices 3 and
        ' 4) are the ones whose check box appearance is toggled.
        Dim showingItem = Me.listView.Items(3)
        Dim hiddingItem = Me.listView.Items(4)
        ' InlineAssignHelper writes the appearance into the fifth item through its ByRef argument
        ' and returns the same value for the fourth, so both items always match. They get Hide
        ' when the box is checked and CheckBox otherwise.
        showingItem.CheckBoxAppearance = InlineAssignHelper(hiddingItem.CheckBoxAppearance, If(Me.CurrentHide, BetterListViewCheckBoxAppearance.Hide, BetterListViewCheckBoxAppearance.CheckBox))

        Me.listView.EndUpdate()
    End Sub

#End Region

#Region "Helpers"

    Private Property CurrentView() As BetterListViewView
        Get
            ' The cast holds only while combo positions equal BetterListViewView values, because
            ' the combo was filled in GetNames order, which is ascending value order.
            Return CType(Me.comboBoxView.SelectedIndex, BetterListViewView)
        End Get
        Set
            Me.comboBoxView.SelectedIndex = value
        End Set
    End Property

    Private Property CurrentThreeState() As Boolean
        Get
            Return Me.checkBoxThreeState.Checked
        End Get
        Set
            Me.checkBoxThreeState.Checked = value
        End Set
    End Property

    Private Property CurrentHide() As Boolean
        Get
            Return Me.checkBoxHide.Checked
        End Get
        Set
            Me.checkBoxHide.Checked = value
        End Set
    End Property

    Private Shared Function InlineAssignHelper(Of T)(ByRef target As T, value As T) As T
        target = value
        Return value
    End Function
#End Region
End Class
End Namespace
