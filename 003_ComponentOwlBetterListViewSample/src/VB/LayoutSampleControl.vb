' Shows ten users as thumbnails in two groups and visualises layout geometry by outlining
' rectangles during custom background drawing. The constructor loads three embedded PNG images,
' builds the groups and items, and hooks DrawGroupBackground and DrawItemBackground. Both handlers
' draw with the shared semi-transparent penPadding. Each uses ExpandRectangle to grow a text or
' inner rectangle by the active layout's padding, so the gap between two outlines shows that
' padding.
Imports ComponentOwl.BetterListView
Imports ComponentOwl.Samples
Imports System.Drawing
Imports System.Reflection

Namespace ComponentOwl.BetterListView.Samples.VB
  
  ''' <summary>
  '''  Layout options of BLV parts.
  ''' </summary>
  <SampleControl("Layout Properties", "Main features", "Adjusting sizes, paddings and margins of control parts.", SampleOptions.Resizable)> _
  <System.ComponentModel.ToolboxItem(False)> _
  Friend NotInheritable Class LayoutSampleControl
    Inherits SampleControl
    
    ''' <summary>
    '''  A size of group icon.
    ''' </summary>
    Public Const GroupIconSize As Integer = 48
    
    ''' <summary>
    ''' These names must match manifest resource names embedded in this assembly;
    ''' GetManifestResourceStream returns Nothing for an unknown name, and Image.FromStream then
    ''' fails.
    ''' </summary>
    Private Const PathIconGroup As String = "ComponentOwl.BetterListView.Samples.VB.layout-icon-group.png"
    Private Const PathIconItem1 As String = "ComponentOwl.BetterListView.Samples.VB.layout-icon-item1.png"
    Private Const PathIconItem2 As String = "ComponentOwl.BetterListView.Samples.VB.layout-icon-item2.png"
    Private ReadOnly brushPadding As Brush
    ''' <summary>
    ''' A single pen is shared by both draw handlers; alpha 64 of 255 keeps the outlines faint over
    ''' the content.
    ''' </summary>
    Private ReadOnly penPadding As Pen
    
    ''' <summary>
    '''  Standard constructor.
    ''' </summary>
    Public Sub New()
      Me.brushPadding = New SolidBrush(Color.FromArgb(24, Color.Green))
      Me.penPadding = New Pen(Color.FromArgb(64, Color.Gray))
      
      Dim executingAssembly As Assembly = System.Reflection.Assembly.GetExecutingAssembly
      Dim imageIconGroup As Image = Image.FromStream(executingAssembly.GetManifestResourceStream(PathIconGroup))
      Dim imageIconItem1 As Image = Image.FromStream(executingAssembly.GetManifestResourceStream(PathIconItem1))
      Dim imageIconItem2 As Image = Image.FromStream(executingAssembly.GetManifestResourceStream(PathIconItem2))
      Dim listView As New BetterListView
      listView.BeginUpdate
      
      ' Group 0 is "Online Users" and group 1 is "Offline Users"; the item loop below indexes them
      ' by these positions.
      listView.Groups.AddRange(New BetterListViewGroup() {New BetterListViewGroup("Online Users"), New BetterListViewGroup("Offline Users")})
      
      Dim group As BetterListViewGroup
      For Each group In listView.Groups
        group.Image = imageIconGroup
      Next
      ' Item order matters, because the loop below assigns groups by index.
      listView.Items.AddRange(New BetterListViewItem() {New BetterListViewItem("Mr. Crow"), New BetterListViewItem("Longin"), New BetterListViewItem("Marty"), New BetterListViewItem("Simone"), New BetterListViewItem("T-Rex"), New BetterListViewItem("Hermann"), New BetterListViewItem("Bernard"), New BetterListViewItem("Joshua"), New BetterListViewItem("Barney"), New BetterListViewItem("Alexis")})
      Dim item As BetterListViewItem
      For Each item In listView.Items
        ' Indexes 0–3 are online and go to group 0 with the first item image; indexes 4–9 go to
        ' group 1 with the second. For example, index 3 is online and index 4 is offline.
        Dim online As Boolean = (item.Index < 4)
        item.Group = listView.Groups(If((online), 0, 1))
        item.Image = If((online), imageIconItem1, imageIconItem2)
      Next
      
      ' With the thumbnail image border removed, the drawn outlines are the only frames around
      ' each element.
      listView.LayoutItemsThumbnails.ImageBorderType = ImageBorderType.None
      listView.ShowGroups = True
      listView.Size = New Size(320, 256)
      listView.OptimizedInvalidation = False
      listView.View = BetterListViewView.Thumbnails
      listView.EndUpdate
      ' Handlers are attached after EndUpdate, so drawing customisation starts with the first real
      ' paint.
      AddHandler listView.DrawGroupBackground, New BetterListViewDrawGroupBackgroundEventHandler(AddressOf Me.BetterListViewOnDrawGroupBackground)
      AddHandler listView.DrawItemBackground, New BetterListViewDrawItemBackgroundEventHandler(AddressOf Me.BetterListViewOnDrawItemBackground)
      Me.SetControls(listView, Nothing, Nothing)
    End Sub
    
    ''' <summary>
    '''  Expands given rectangle with given padding.
    ''' </summary>
    Private Shared Function ExpandRectangle(ByVal rect As Rectangle, ByVal pad As Padding) As Rectangle
      ' Padding.Horizontal is Left+Right and Vertical is Top+Bottom. For example, rect
      ' (10,20,100,30) with padding Left 2, Top 3, Right 4, Bottom 5 becomes (8,17,106,38).
      Return New Rectangle((rect.Left - pad.Left), (rect.Top - pad.Top), (rect.Width + pad.Horizontal), (rect.Height + pad.Vertical))
    End Function
    
    ''' <summary>
    '''  Draws group background and layout properties.
    ''' </summary>
    Private Sub BetterListViewOnDrawGroupBackground(ByVal sender As Object, ByVal eventArgs As BetterListViewDrawGroupBackgroundEventArgs)
      ' The group layout is taken from the sender, while the item handler below reads its layout
      ' through Me.Component instead.
      Dim layout As BetterListViewLayoutGroups = CType(sender,BetterListView).LayoutGroupsCurrent
      Dim boundsSelection As Rectangle = eventArgs.GroupBounds.BoundsSelection
      Dim boundsText As Rectangle = eventArgs.GroupBounds.BoundsText
      Dim boundsWithPadding As Rectangle = LayoutSampleControl.ExpandRectangle(boundsText, layout.TextPadding)
      ' Three outlines are drawn: the group's selection area, its text area, and the text area
      ' grown by TextPadding. The ring between the last two is the text padding.
      eventArgs.Graphics.DrawRectangle(Me.penPadding, boundsSelection)
      eventArgs.Graphics.DrawRectangle(Me.penPadding, boundsText)
      eventArgs.Graphics.DrawRectangle(Me.penPadding, boundsWithPadding)
    End Sub
    
    ''' <summary>
    '''  Draws item background and layout properties.
    ''' </summary>
    Private Sub BetterListViewOnDrawItemBackground(ByVal sender As Object, ByVal eventArgs As BetterListViewDrawItemBackgroundEventArgs)
      ' Four nested outlines are drawn: spacing, outer and inner bounds, then inner bounds grown
      ' by ElementInnerPadding.
      Dim layout As BetterListViewLayoutItems = CType(Me.Component, BetterListView).LayoutItemsCurrent
      Dim itemOuterBounds, itemInnerBounds, itemWithPaddingBounds As Rectangle
      Dim itemSpacingBounds As Rectangle = eventArgs.ItemBounds.BoundsSpacing
      itemOuterBounds = eventArgs.ItemBounds.BoundsOuter
      itemInnerBounds = eventArgs.ItemBounds.BoundsInner
      itemWithPaddingBounds = LayoutSampleControl.ExpandRectangle(itemInnerBounds, layout.ElementInnerPadding)
      eventArgs.Graphics.DrawRectangle(Me.penPadding, itemSpacingBounds)
      eventArgs.Graphics.DrawRectangle(Me.penPadding, itemOuterBounds)
      eventArgs.Graphics.DrawRectangle(Me.penPadding, itemInnerBounds)
      eventArgs.Graphics.DrawRectangle(Me.penPadding, itemWithPaddingBounds)
    End Sub
    
  End Class
  
End Namespace
