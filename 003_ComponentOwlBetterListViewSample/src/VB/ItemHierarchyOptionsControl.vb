' Option panel that edits a BetterListView passed in by the caller: it sets whether expand buttons
' are shown and picks between the track bar's indent value and -1. Each change to a check box or
' the track bar leads to UpdateView, which copies the current settings into the list.
Imports System.ComponentModel

Namespace ComponentOwl.BetterListView.Samples.VB

<ToolboxItem(False)> _
Friend NotInheritable Class ItemHierarchyOptionsControl
    Inherits UserControl

    '
    ' Constants
    '

    Private Const DefaultShowExpandButtons As Boolean = True
    ''' <summary>
    ''' The custom indent starts switched off, so the list starts with -1 as its indent and the
    ''' track bar disabled.
    ''' </summary>
    Private Const DefaultCustomIndent As Boolean = False
    Private Const DefaultIndent As Integer = 16

    '
    ' Variables
    '

    Private ReadOnly listView As BetterListView

    '
    ' Properties
    '

    Private Property CurrentShowExpandButtons As Boolean
        Get
            Return checkBoxExpandButtons.Checked
        End Get
        Set(value As Boolean)
            checkBoxExpandButtons.Checked = value
        End Set
    End Property

    Private Property CurrentCustomIndent As Boolean
        Get
            Return checkBoxCustomIndent.Checked
        End Get
        Set(value As Boolean)
            checkBoxCustomIndent.Checked = value
        End Set
    End Property

    Private Property CurrentIndent As Integer
        Get
            Return trackBarIndent.Value
        End Get
        Set(value As Integer)
            trackBarIndent.Value = value
        End Set
    End Property

    '
    ' Constructors
    '

    ' For designer support
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(listView As BetterListView)
        ' Stored before InitializeComponent, so the list is already set if UpdateView runs while
        ' the controls are being set up.
        Me.listView = listView

        InitializeComponent()

        ' These properties go through the check boxes and the track bar, so they can only be set
        ' after InitializeComponent has created them. DefaultIndent must lie within the track
        ' bar's range or the Value setter throws.
        CurrentShowExpandButtons = DefaultShowExpandButtons
        CurrentCustomIndent = DefaultCustomIndent
        CurrentIndent = DefaultIndent

        ' Pushes the default settings to the list right away, without waiting for user input.
        UpdateView()
    End Sub

    '
    ' Methods
    '

    Private Sub CheckBoxExpandButtonsOnCheckedChanged(sender As Object, eventArgs As EventArgs)
        UpdateView()
    End Sub

    Private Sub CheckBoxCustomOnCheckedChanged(sender As Object, eventArgs As EventArgs)
        UpdateView()
    End Sub

    Private Sub TrackBarIndentOnValueChanged(sender As Object, eventArgs As EventArgs)
        UpdateView()
    End Sub

    Private Sub UpdateView()
        listView.ShowItemExpandButtons = CurrentShowExpandButtons
        ' When the custom indent box is unchecked, -1 is passed and the track bar value is
        ' ignored. The track bar is also disabled in that case.
        listView.Indent = If(CurrentCustomIndent, CurrentIndent, -1)
        trackBarIndent.Enabled = CurrentCustomIndent
    End Sub

End Class

End Namespace
