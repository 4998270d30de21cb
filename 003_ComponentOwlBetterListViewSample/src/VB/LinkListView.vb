' Turns LinkItem entries into links that are underlined with a hand cursor while hovered.
' OnMouseMove hit-tests through GetLinkItem and remembers the single hovered link in
' linkItemCurrent. OnMouseDown and OnMouseUp both depend on that field. A press over a link skips
' base handling, and a release recolours the link as visited before raising LinkClicked and then
' running base MouseUp.
Imports ComponentOwl.BetterListView
Imports System.Drawing
Imports System.Windows.Forms

Namespace ComponentOwl.BetterListView.Samples.VB
  
  ''' <summary>
  '''  A simple link list view.
  ''' </summary>
  Friend NotInheritable Class LinkListView
    Inherits BetterListView
    
    ''' <summary>
    '''  Occurs when link item has been clicked.
    ''' </summary>
    Public Event LinkClicked As EventHandler
    
    Private readonly fontLink As Font
    ''' <summary>
    ''' Holds the link under the pointer, or Nothing. Only OnMouseMove changes it, and the
    ''' mouse-button overrides read it.
    ''' </summary>
    Private linkItemCurrent As LinkItem
    
    ''' <summary>
    '''  Standard constructor.
    ''' </summary>
    Public Sub New()
      MyBase.New
      Me.fontLink = New Font(Control.DefaultFont, FontStyle.Underline)
    End Sub
    
    ''' <summary>
    '''  Raises the MouseMove event.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
      MyBase.OnMouseMove(e)
      Dim hoveredItem As LinkItem = Me.GetLinkItem(e.Location)
      Me.BeginUpdate
      ' Fonts and cursor change only when the hovered link changes. The old link is restored
      ' first, then the new one is underlined. If nothing is hovered and nothing was, the cursor
      ' is still reset.
      If Not (Object.ReferenceEquals(Me.linkItemCurrent, hoveredItem)) Then
        If Not (Me.linkItemCurrent Is Nothing) Then
          ' The previous link gets Control.DefaultFont back rather than any font it had before
          ' hovering.
          Me.linkItemCurrent.Font = Control.DefaultFont
          Me.Cursor = Cursors.Default
        End If
        If Not (hoveredItem Is Nothing) Then
          hoveredItem.Font = Me.fontLink
          Me.Cursor = Cursors.Hand
        End If
        Me.linkItemCurrent = hoveredItem
      ElseIf (hoveredItem Is Nothing) Then
        Me.Cursor = Cursors.Default
      End If
      Me.EndUpdate
    End Sub
    
    ''' <summary>
    '''  Raises the MouseDown event.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
      ' Skipping the base handler while over a link keeps the press from selecting or otherwise
      ' acting on the item.
      If Not (Me.linkItemCurrent Is Nothing) Then
        Return
      End If
      MyBase.OnMouseDown(e)
    End Sub
    
    ''' <summary>
    '''  Raises the MouseUp event.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
      If Not (Me.linkItemCurrent Is Nothing) Then
        ' The event carries only the list view and EventArgs.Empty, so subscribers cannot tell
        ' which link was clicked.
        Me.linkItemCurrent.ForeColor = Color.BlueViolet
        RaiseEvent LinkClicked(Me, EventArgs.Empty)
      End If
      MyBase.OnMouseUp(e)
    End Sub
    
    ''' <summary>
    '''  Tries to get link item on a given point.
    ''' </summary>
    Private Function GetLinkItem(ByVal ptMouse As Point) As LinkItem
      Dim item As BetterListViewItem = Me.GetItemAt(ptMouse)
      If (item Is Nothing) Then
        Return Nothing
      End If
      Dim candidate As LinkItem = TryCast(item,LinkItem)
      ' Only the text area of the first sub-item counts as the link, not the whole row.
      If Not (candidate Is Nothing) AndAlso candidate.Bounds.SubItemBounds(0).BoundsText.Contains(ptMouse) Then
        Return candidate
      End If
      ' When an item forbids selecting its children, its direct children are hit-tested too. This
      ' lets a LinkItem child, like the one under the profile item in LinksSampleControl, be
      ' hovered and clicked.
      If Not (item.AllowSelectChildItems) Then
        For Each child As BetterListViewItem In item
          candidate = TryCast(child,LinkItem)
          If Not (candidate Is Nothing) AndAlso candidate.Bounds.SubItemBounds(0).BoundsText.Contains(ptMouse) Then
            Return candidate
          End If
        Next
      End If
      Return Nothing
    End Function
    
  End Class
  
End Namespace
