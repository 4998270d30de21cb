' Lets the user choose where a list view's background image sits, how it is laid out and how
' opaque it is, and applies each choice straight to the list view it was given. Nine radio
' buttons, a layout combo box and an opacity track bar hold the state, and the private Current
' properties convert between those controls and enum or byte values. The list view constructor
' fills the combo, applies the defaults, pushes them once, and only then attaches handlers; after
' that every change calls UpdateView.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace ComponentOwl.BetterListView.Samples.VB
<ToolboxItem(False)> _
Partial Friend NotInheritable Class BackgroundImageOptionsControl
    Inherits UserControl
    ''' <summary>
    ''' Initial settings, written into the controls by the list view constructor and reaching the
    ''' list view through its first UpdateView call.
    ''' </summary>
    Private DefaultBackgroundImageAlignment As ContentAlignment = ContentAlignment.BottomRight
    Private DefaultBackgroundImageLayout As ImageLayout = ImageLayout.None
    Private DefaultBackgroundImageOpacity As Byte = 64
    ''' <summary>
    ''' Stays Nothing under the parameterless constructor, which attaches no handlers, so UpdateView
    ''' is never reached that way.
    ''' </summary>
    Private ReadOnly listView As BetterListView

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(listView As BetterListView)
        InitializeComponent()

        Me.listView = listView

        Me.comboBoxLayout.BeginUpdate()
        ' Enum.GetNames returns names in ascending value order, so each item's index equals its
        ' ImageLayout value (None at 0 through Zoom at 4). CurrentBackgroundImageLayout relies on
        ' this when it casts SelectedIndex.
        For Each name As String In [Enum].GetNames(GetType(ImageLayout))
            Me.comboBoxLayout.Items.Add(name)
        Next
        Me.comboBoxLayout.EndUpdate()

        ' No handler is attached yet, so these assignments do not trigger UpdateView; the single
        ' call below applies all three at once.
        Me.CurrentBackgroundImageAlignment = DefaultBackgroundImageAlignment
        Me.CurrentBackgroundImageLayout = DefaultBackgroundImageLayout
        Me.CurrentBackgroundImageOpacity = DefaultBackgroundImageOpacity

        Me.UpdateView()

        ' Register for events
        AddHandler Me.radioButtonAlignmentTopLeft.Click, AddressOf RadioButtonAlignmentOnClick
        ' The radio buttons use Click rather than CheckedChanged. Switching the selection changes
        ' Checked on two buttons but raises Click once, so UpdateView runs once per choice.
        AddHandler Me.radioButtonAlignmentTopCenter.Click, AddressOf RadioButtonAlignmentOnClick
        AddHandler Me.radioButtonAlignmentTopRight.Click, AddressOf RadioButtonAlignmentOnClick
        AddHandler Me.radioButtonAlignmentMiddleLeft.Click, AddressOf RadioButtonAlignmentOnClick
        AddHandler Me.radioButtonAlignmentMiddleCenter.Click, AddressOf RadioButtonAlignmentOnClick
        AddHandler Me.radioButtonAlignmentMiddleRight.Click, AddressOf RadioButtonAlignmentOnClick
        AddHandler Me.radioButtonAlignmentBottomLeft.Click, AddressOf RadioButtonAlignmentOnClick
        AddHandler Me.radioButtonAlignmentBottomCenter.Click, AddressOf RadioButtonAlignmentOnClick
        AddHandler Me.radioButtonAlignmentBottomRight.Click, AddressOf RadioButtonAlignmentOnClick
        AddHandler Me.comboBoxLayout.SelectedIndexChanged, AddressOf ComboBoxLayoutOnSelectedIndexChanged
        AddHandler Me.trackBarOpacity.ValueChanged, AddressOf TrackBarOpacityOnValueChanged
    End Sub

#Region "Events"

    Private Sub RadioButtonAlignmentOnClick(sender As Object, eventArgs As EventArgs)
        Me.UpdateView()
    End Sub

    Private Sub ComboBoxLayoutOnSelectedIndexChanged(sender As Object, eventArgs As EventArgs)
        Me.UpdateView()
    End Sub

    Private Sub TrackBarOpacityOnValueChanged(sender As Object, eventArgs As EventArgs)
        Me.UpdateView()
    End Sub

#End Region

#Region "Update"

    ''' <summary>
    ''' Copies all three settings no matter which control changed, so the list view always matches
    ''' the whole panel. BeginUpdate and EndUpdate bracket the assignments so the list view receives
    ''' them as one batch.
    ''' </summary>
    Private Sub UpdateView()
        Me.listView.BeginUpdate()
        Me.listView.BackgroundImageAlignment = Me.CurrentBackgroundImageAlignment
        Me.listView.BackgroundImageLayout = Me.CurrentBackgroundImageLayout
        Me.listView.BackgroundImageOpacity = Me.CurrentBackgroundImageOpacity
        Me.listView.EndUpdate()
    End Sub

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Tests eight buttons in turn; TopLeft is never tested but is returned whenever none of those
    ''' eight is checked, including when no button is checked at all.
    ''' </summary>
    Private Property CurrentBackgroundImageAlignment() As ContentAlignment
        Get
            If Me.radioButtonAlignmentTopCenter.Checked Then
                Return ContentAlignment.TopCenter
            Else
                If Me.radioButtonAlignmentTopRight.Checked Then
                    Return ContentAlignment.TopRight
                Else
                    If Me.radioButtonAlignmentMiddleLeft.Checked Then
                        Return ContentAlignment.MiddleLeft
                    Else
                        If Me.radioButtonAlignmentMiddleCenter.Checked Then
                            Return ContentAlignment.MiddleCenter
                        Else
                            If Me.radioButtonAlignmentMiddleRight.Checked Then
                                Return ContentAlignment.MiddleRight
                            Else
                                If Me.radioButtonAlignmentBottomLeft.Checked Then
                                    Return ContentAlignment.BottomLeft
                                Else
                                    If Me.radioButtonAlignmentBottomCenter.Checked Then
                                        Return ContentAlignment.BottomCenter
                                    Else
                                        If Me.radioButtonAlignmentBottomRight.Checked Then
                                            Return ContentAlignment.BottomRight
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            Return ContentAlignment.TopLeft
        End Get
        Set
            ' Checks the button for the given alignment; any value other than the nine listed
            ' matches no case and leaves the buttons as they were.
            Select Case value
                Case ContentAlignment.TopLeft
                    Me.radioButtonAlignmentTopLeft.Checked = True
                    Exit Select

                Case ContentAlignment.TopCenter
                    Me.radioButtonAlignmentTopCenter.Checked = True
                    Exit Select

                Case ContentAlignment.TopRight
                    Me.radioButtonAlignmentTopRight.Checked = True
                    Exit Select

                Case ContentAlignment.MiddleLeft
                    Me.radioButtonAlignmentMiddleLeft.Checked = True
                    Exit Select

                Case ContentAlignment.MiddleCenter
                    Me.radioButtonAlignmentMiddleCenter.Checked = True
                    Exit Select

                Case ContentAlignment.MiddleRight
                    Me.radioButtonAlignmentMiddleRight.Checked = True
                    Exit Select

                Case ContentAlignment.BottomLeft
                    Me.radioButtonAlignmentBottomLeft.Checked = True
                    Exit Select

                Case ContentAlignment.BottomCenter
                    Me.radioButtonAlignmentBottomCenter.Checked = True
                    Exit Select

                Case ContentAlignment.BottomRight
                    Me.radioButtonAlignmentBottomRight.Checked = True
                    Exit Select
            End Select
        End Set
    End Property

    Private Property CurrentBackgroundImageLayout() As ImageLayout
        Get
            ' The cast depends on combo positions equalling ImageLayout values, as arranged by the
            ' constructor's fill loop; for example, index 2 gives Center.
            Return CType(Me.comboBoxLayout.SelectedIndex, ImageLayout)
        End Get
        Set
            Me.comboBoxLayout.SelectedIndex = value
        End Set
    End Property

    Private Property CurrentBackgroundImageOpacity() As Byte
        Get
            ' CByte requires the track bar's value to stay within 0 to 255, otherwise it raises an
            ' OverflowException.
            Return CByte(Me.trackBarOpacity.Value)
        End Get
        Set
            Me.trackBarOpacity.Value = value
        End Set
    End Property

#End Region
End Class
End Namespace
