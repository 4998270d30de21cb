' Exposes one check box as an on/off switch for label formatting: EnableFormatting reads its
' Checked state, and every change is passed on as EnableFormattingChanged with the original event
' args.
Imports System.ComponentModel

Namespace ComponentOwl.BetterListView.Samples.VB

<ToolboxItem(False)> _
Friend NotInheritable Class ItemFormatOptionsControl
    Inherits UserControl

    '
    ' Properties
    '

    Public ReadOnly Property EnableFormatting As Boolean
        Get
            Return checkBoxFormat.Checked
        End Get
    End Property

    '
    ' Events
    '

    Public Event EnableFormattingChanged As EventHandler

    '
    ' Constructors
    '

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub CheckBoxFormatCheckedChanged(sender As Object, e As EventArgs) _
        Handles checkBoxFormat.CheckedChanged

        RaiseEvent EnableFormattingChanged(Me, e)
    End Sub

End Class

End Namespace
