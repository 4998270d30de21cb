' Builds a LinkListView with two top-level items: a link item with one photo, and a profile item
' with another photo plus two child items (italic text and a URL link). Photos ride in each item's
' Tag and are painted by LinkListViewDrawItem inside image space reserved through the layout.
' Clicking any link shows a message box through the LinkClicked event.
Imports ComponentOwl.BetterListView
Imports ComponentOwl.Samples
Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms

Namespace ComponentOwl.BetterListView.Samples.VB
  
  ''' <summary>
  '''  Links sample control.
  ''' </summary>
  <SampleControl("Links", "Main features", "How to make working links within items.", SampleOptions.None)> _
  <System.ComponentModel.ToolboxItem(False)> _
  Friend NotInheritable Class LinksSampleControl
    Inherits SampleControl
    
    Private Const PathPhoto1 As String = "ComponentOwl.BetterListView.Samples.VB.photo1.jpg"
    Private Const PathPhoto2 As String = "ComponentOwl.BetterListView.Samples.VB.photo2.jpg"
    ''' <summary>
    ''' This pixel margin is reused for row height, reserved image width and the photo's left
    ''' offset.
    ''' </summary>
    Private Const Spacing As Integer = 8
    
    ''' <summary>
    '''  Standard constructor.
    ''' </summary>
    Public Sub New()
      MyBase.New(480, 320, False)
      Dim executingAssembly As Assembly = System.Reflection.Assembly.GetExecutingAssembly
      Dim photo1 As Image = Image.FromStream(executingAssembly.GetManifestResourceStream(PathPhoto1))
      Dim photo2 As Image = Image.FromStream(executingAssembly.GetManifestResourceStream(PathPhoto2))
      Dim itemLink As BetterListViewItem
      Dim itemProfile As BetterListViewItem
      Dim listView As New LinkListView
      listView.BeginUpdate
      ' CustomHeight of photo height plus 16 leaves 8 pixels above and below the photo, which
      ' LinkListViewDrawItem centres vertically.
      itemLink = New LinkItem With {.AlignHorizontal = TextAlignmentHorizontal.Near, .CustomHeight = (photo1.Height + (Spacing * 2)), .ForeColor = Color.Blue, .Tag = photo1, .Text = "Create profile...", .Url = ""}
      itemProfile = New BetterListViewItem With {.Font = WinFormsUtils.CreateFont((Control.DefaultFont.SizeInPoints * 1.2!), FontStyle.Bold), .Tag = photo2, .Text = "Anna Petrova"}
      itemProfile.ChildItems.AddRange(New BetterListViewItem() {New BetterListViewItem With {.Font = WinFormsUtils.CreateFont(FontStyle.Italic), .Text = "I love ice cream, travelling and Zouk dance!" & vbCrLf & "Looking for a handsome adventurer..." & vbCrLf & "Will I find you?"}, New LinkItem With {.ForeColor = Color.Blue, .Url = "http://www.sample-vendor.example", .Text = "http://www.sample-vendor.example"}})
      ' With child selection off, LinkListView's hit test also checks these children, which is how
      ' the URL child becomes clickable.
      itemProfile.AllowSelectChildItems = False
      listView.Items.AddRange(New BetterListViewItem() {itemLink, itemProfile})
      listView.AutoSizeItemsInDetailsView = True
      listView.LayoutItemsCurrent.AutoSizeImages = False
      listView.LayoutItemsCurrent.MaximumTextLines = 3
      ' Reserves a column as wide as photo1 plus 8 on each side. No item sets Image, so this space
      ' stays free for the photo drawn by hand, which also assumes photo2 is no wider than photo1.
      listView.LayoutItemsCurrent.ImageSize = New BetterListViewImageSize(New Size((photo1.Width + (Spacing * 2)), 1))
      listView.ShowItemExpandButtons = False
      AddHandler listView.DrawItem, New BetterListViewDrawItemEventHandler(AddressOf Me.LinkListViewDrawItem)
      AddHandler listView.LinkClicked, New EventHandler(AddressOf Me.LinkListViewLinkClicked)
      listView.EndUpdate
      Me.SetControls(listView, Nothing, Nothing)
    End Sub
    
    ''' <summary>
    '''  Draws photo for link item manually.
    ''' </summary>
    Private Sub LinkListViewDrawItem(ByVal sender As Object, ByVal eventArgs As BetterListViewDrawItemEventArgs)
      ' Only items whose Tag holds an Image get a photo; the two child items skip drawing here.
      Dim photo As Image = TryCast(eventArgs.Item.Tag,Image)
      If Not (photo Is Nothing) Then
        Dim bounds As Rectangle = eventArgs.ItemBounds.BoundsSelection
        ' The photo sits 8 pixels from the left and is centred vertically using >> 1 as integer
        ' halving. For example, bounds height 116 and photo height 100 give a top offset of 8.
        Dim photoBounds As New Rectangle((bounds.Left + Spacing), (bounds.Top + ((bounds.Height - photo.Height) >> 1)), photo.Width, photo.Height)
        ' DrawRectangle covers x through x+width, so a 100-pixel-wide photo at x=10 gets a frame
        ' from 8 to 111, a 2-pixel margin on both sides.
        Dim photoExpandedBounds As New Rectangle((photoBounds.Left - 2), (photoBounds.Top - 2), (photoBounds.Width + 3), (photoBounds.Height + 3))
        ' The white fill comes first, then the photo, then the gray frame, so the frame stays
        ' visible over the fill.
        eventArgs.Graphics.FillRectangle(Brushes.White, photoExpandedBounds)
        eventArgs.Graphics.DrawImage(photo, photoBounds, 0, 0, photo.Width, photo.Height, GraphicsUnit.Pixel)
        eventArgs.Graphics.DrawRectangle(Pens.Gray, photoExpandedBounds)
      End If
    End Sub
    
    ''' <summary>
    '''  Displays a message box.
    ''' </summary>
    Private Sub LinkListViewLinkClicked(ByVal sender As Object, ByVal e As EventArgs)
      MessageBox.Show("Link clicked.")
    End Sub
    
  End Class
  
End Namespace
