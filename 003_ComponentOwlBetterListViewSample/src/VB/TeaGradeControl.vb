' Edits a tea grade held in a list view sub-item through six check boxes, one per grade flag.
' GetData copies the TeaGrade in the sub-item's Tag into the boxes, CurrentTeaGrade folds the
' checked boxes back into flags, and SetData writes those flags to Tag and their short code to
' Text. Enter, Escape, the two buttons and focus leaving the control all end editing by raising
' the accept or cancel events. Each of these events is raised on both the public event and the
' interface event. The interface members forward to the public ones after checking for a null
' sub-item.
Imports System
Imports System.ComponentModel
Imports System.Text
Imports System.Windows.Forms
Imports ComponentOwl.BetterListView
Imports ComponentOwl.BetterListView.Samples

Namespace ComponentOwl.BetterListView.Samples.VB

  ' Editor providing a combination of various 'C' grades of tea. The grade is
  ' stored in subItem.Tag as a TeaGrade value and shown in subItem.Text as a short code.

  <ToolboxItem(False)> _
  Friend NotInheritable Partial Class TeaGradeControl
    Inherits UserControl
    Implements IBetterListViewEmbeddedControl

    Public Sub New()
      InitializeComponent()
      ' Focus hooks are attached only at run time, not in the designer. Validation is turned off
      ' so that leaving a child control is not held up.
      If System.ComponentModel.LicenseManager.UsageMode = LicenseUsageMode.Runtime Then
        CausesValidation = False
        Dim c As Control
        For Each c In Controls
          AddHandler c.LostFocus, AddressOf ControlOnLostFocus
        Next c
      End If
    End Sub

    ''' <summary>
    ''' Letters follow a fixed order, and both Finest and Flowery emit "F". All six flags give
    ''' "FTGFOP", and Golden plus Pekoe gives "GP".
    ''' </summary>
    Public Shared Function TeaGradeToString(teaGrade As TeaGrade) As String
      If teaGrade = TeaGrade.Unknown Then
        Return "unknown"
      End If
      Dim sb As New StringBuilder()
      If (teaGrade And TeaGrade.Finest) = TeaGrade.Finest Then
        sb.Append("F"c)
      End If
      If (teaGrade And TeaGrade.Tippy) = TeaGrade.Tippy Then
        sb.Append("T"c)
      End If
      If (teaGrade And TeaGrade.Golden) = TeaGrade.Golden Then
        sb.Append("G"c)
      End If
      If (teaGrade And TeaGrade.Flowery) = TeaGrade.Flowery Then
        sb.Append("F"c)
      End If
      If (teaGrade And TeaGrade.Orange) = TeaGrade.Orange Then
        sb.Append("O"c)
      End If
      If (teaGrade And TeaGrade.Pekoe) = TeaGrade.Pekoe Then
        sb.Append("P"c)
      End If
      Return sb.ToString()
    End Function

    Public Sub GetData(subItem As BetterListViewSubItem)
      ' A missing Tag, or a Tag that is not a TeaGrade, is treated as Unknown and leaves every box
      ' unchecked.
      Dim grade As TeaGrade = If(subItem.Tag IsNot Nothing AndAlso TypeOf subItem.Tag Is TeaGrade, CType(subItem.Tag, TeaGrade), TeaGrade.Unknown)
      checkBoxFinest.Checked  = (grade And TeaGrade.Finest)  = TeaGrade.Finest
      checkBoxTippy.Checked   = (grade And TeaGrade.Tippy)   = TeaGrade.Tippy
      checkBoxGolden.Checked  = (grade And TeaGrade.Golden)  = TeaGrade.Golden
      checkBoxFlowery.Checked = (grade And TeaGrade.Flowery) = TeaGrade.Flowery
      checkBoxOrange.Checked  = (grade And TeaGrade.Orange)  = TeaGrade.Orange
      checkBoxPekoe.Checked   = (grade And TeaGrade.Pekoe)   = TeaGrade.Pekoe
    End Sub

    ''' <summary>
    ''' Tag keeps the exact flags because Text alone cannot be parsed back: two different flags
    ''' share the letter F.
    ''' </summary>
    Public Sub SetData(subItem As BetterListViewSubItem)
      Dim grade As TeaGrade = CurrentTeaGrade
      subItem.Text = TeaGradeToString(grade)
      subItem.Tag  = grade
    End Sub

    Public Sub SetSize(subItem As BetterListViewSubItem, placement As BetterListViewEmbeddedControlPlacement)
      ' Do nothing. We could set another size in case we needed it.
    End Sub

    Public ReadOnly Property LabelText As String
      Get
        Return TeaGradeToString(CurrentTeaGrade)
      End Get
    End Property

    ''' <summary>
    ''' Starts from Unknown and ORs in one flag per checked box. With no box checked it stays
    ''' Unknown, so LabelText shows "unknown".
    ''' </summary>
    Private ReadOnly Property CurrentTeaGrade As TeaGrade
      Get
        Dim grade As TeaGrade = TeaGrade.Unknown
        If checkBoxFinest.Checked Then
          grade = grade Or TeaGrade.Finest
        End If
        If checkBoxTippy.Checked Then
          grade = grade Or TeaGrade.Tippy
        End If
        If checkBoxGolden.Checked Then
          grade = grade Or TeaGrade.Golden
        End If
        If checkBoxFlowery.Checked Then
          grade = grade Or TeaGrade.Flowery
        End If
        If checkBoxOrange.Checked Then
          grade = grade Or TeaGrade.Orange
        End If
        If checkBoxPekoe.Checked Then
          grade = grade Or TeaGrade.Pekoe
        End If
        Return grade
      End Get
    End Property

    Public Shadows Event RequestAccept As EventHandler
    Public Shadows Event RequestCancel As EventHandler

    ''' <summary>
    ''' Handles keys that reach the user control itself. Keys pressed on a check box are handled
    ''' separately in CheckBoxOnKeyDown.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(eventArgs As KeyEventArgs)
      If eventArgs.KeyCode = Keys.Enter Then
        PerformRequestAccept()
      End If
      If eventArgs.KeyCode = Keys.Escape Then
        PerformRequestCancel()
      End If
      MyBase.OnKeyDown(eventArgs)
    End Sub

    ''' <summary>
    ''' Runs when any child loses focus. Editing is accepted only if neither this control nor any of
    ''' its children still has focus, so moving between boxes does not end the edit.
    ''' </summary>
    Private Sub ControlOnLostFocus(sender As Object, eventArgs As EventArgs)
      Dim focused As Boolean = Me.Focused
      If Not focused Then
        For Each c As Control In Controls
          If c.Focused Then
            focused = True
            Exit For
          End If
        Next c
      End If
      If Not focused Then
        PerformRequestAccept()
      End If
    End Sub

    Private Sub ButtonSubmitOnClick(sender As Object, eventArgs As EventArgs) Handles buttonSubmit.Click
      PerformRequestAccept()
    End Sub

    Private Sub ButtonCancelOnClick(sender As Object, eventArgs As EventArgs) Handles buttonCancel.Click
      PerformRequestCancel()
    End Sub

    ''' <summary>
    ''' Check boxes take the keyboard focus, so Enter and Escape must be caught here as well as in
    ''' OnKeyDown.
    ''' </summary>
    Private Sub CheckBoxOnKeyDown(obj As Object, eventArgs As KeyEventArgs) Handles checkBoxFinest.KeyDown, checkBoxTippy.KeyDown, checkBoxGolden.KeyDown, checkBoxFlowery.KeyDown, _
      checkBoxPekoe.KeyDown, checkBoxOrange.KeyDown
      If eventArgs.KeyCode = Keys.Enter Then
        PerformRequestAccept()
      End If
      If eventArgs.KeyCode = Keys.Escape Then
        PerformRequestCancel()
      End If
    End Sub

    ''' <summary>
    ''' Subscribers to the public event and to the interface event are both notified, public first.
    ''' </summary>
    Private Sub PerformRequestAccept()
      RaiseEvent RequestAccept(Me, EventArgs.Empty)
      RaiseEvent IBetterListViewEmbeddedControl_RequestAccept(Me, EventArgs.Empty)
    End Sub

    Private Sub PerformRequestCancel()
      RaiseEvent RequestCancel(Me, EventArgs.Empty)
      RaiseEvent IBetterListViewEmbeddedControl_RequestCancel(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The label argument is ignored, and a null sub-item leaves the check boxes unchanged.
    ''' </summary>
    Public Sub GetData(subItem As BetterListViewSubItem, label As String) Implements IBetterListViewEmbeddedControl.GetData
      If subItem IsNot Nothing Then
        GetData(subItem)
      End If
    End Sub

    Private ReadOnly Property [IBetterListViewEmbeddedControl_LabelText]() As String Implements IBetterListViewEmbeddedControl.LabelText
      Get
        Return LabelText
      End Get
    End Property

    Private Event IBetterListViewEmbeddedControl_RequestAccept As EventHandler Implements IBetterListViewEmbeddedControl.RequestAccept
    Private Event IBetterListViewEmbeddedControl_RequestCancel As EventHandler Implements IBetterListViewEmbeddedControl.RequestCancel
    ''' <summary>
    ''' The label argument is ignored, and a null sub-item is skipped without writing anything.
    ''' </summary>
    Public Sub SetData(subItem As BetterListViewSubItem, label As String) Implements IBetterListViewEmbeddedControl.SetData
      If subItem IsNot Nothing Then
        SetData(subItem)
      End If
    End Sub

    Sub SetSize1(subItem As BetterListViewSubItem, placement As BetterListViewEmbeddedControlPlacement)
     ' Do nothing. We could set another size in case we needed it.
    End Sub

    ''' <summary>
    ''' The interface's size request is passed to SetSize1, which keeps the control's current size.
    ''' </summary>
    Private Sub [IBetterListViewEmbeddedControl_SetSize](subItem As BetterListViewSubItem, placement As BetterListViewEmbeddedControlPlacement) Implements IBetterListViewEmbeddedControl.SetSize
      SetSize1(subItem, placement)
    End Sub


  End Class
End Namespace
