' A tree-style folder browser built on BetterListView. The root items are a desktop node with four
' fixed special-folder children, followed by one node per drive. Folder children are read from the
' file system only when an item is selected, expanded or navigated through. Setting
' SelectedDirectory goes through Drill, which walks the path one segment at a time, loading and
' expanding each level, and then raises DirectoryChanged with the final selection. RefreshTree
' rebuilds the roots and carries the old expansion state over to the new items. Renew compares
' expanded items with the disk and falls back to RefreshTree on any mismatch. The updating flag
' wraps programmatic changes so that the selection, expand and collapse overrides skip their
' user-driven work.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports ComponentOwl.BetterListView
Imports System.Drawing

Namespace ComponentOwl.BetterListView.Samples.VB
	
	''' <summary>
	''' Represents a simple file browser control.
	''' </summary>
	Friend NotInheritable Class FolderListView
		Inherits Global.ComponentOwl.BetterListView.BetterListView
		
		''' <summary>
		''' Manifest resource name of the icon strip. AddStrip in the constructor slices it into
		''' 16x16 images, and UpdateItemIcon selects among them by casting FolderIcon values to
		''' Integer.
		''' </summary>
		Private Const PathImageList As String = "ComponentOwl.BetterListView.Samples.VB.Strip.FolderView.png"
		
		''' <summary>
		''' True while the control changes selection or expansion itself. OnSelectedItemsChanged,
		''' OnItemExpand and OnItemCollapse return early, so these changes neither load folders nor
		''' raise DirectoryChanged from inside.
		''' </summary>
		Private updating As Boolean
		''' <summary>
		''' When True, Drill first looks for the path under the first root item and its direct
		''' children, and only then walks the drives. It is taken from the IsVirtual value of each
		''' user selection.
		''' </summary>
		Private lastVirtual As Boolean
		
		''' <summary>
		''' Gets or sets the selected item.
		''' </summary>
		<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
		Public Property SelectedFolderListViewItem() As FolderListViewItem
			Get
				' Only the first selected item counts. The constructor turns MultiSelect off.
				If Me.SelectedItems.Count <> 0 Then
					Return CType(Me.SelectedItems(0), FolderListViewItem)
				Else
					Return Nothing
				End If
			End Get
			Set
				BeginUpdate()
				SelectedItems.Clear()
				value.Selected = True
				EndUpdate()
			End Set
		End Property
		
		''' <summary>
		''' Gets the selected directories.
		''' </summary>
		Public ReadOnly Property SelectedDirectories() As ReadOnlyCollection(Of String)
			Get
				Dim result As New List(Of String)()
				' With check boxes shown, the result holds every checked item in the whole tree,
				' not the highlighted one. Otherwise it holds at most the selected path, or is
				' empty.
				If Me.CheckBoxes <> BetterListViewCheckBoxes.Hide Then
					Me.GetSelectedDirectories(Me.Items, result)
				ElseIf Not String.IsNullOrEmpty(Me.SelectedDirectory) Then
					result.Add(Me.SelectedDirectory)
				End If
				Return result.AsReadOnly
			End Get
		End Property
		
		''' <summary>
		''' Gets or sets the selected directory.
		''' </summary>
		Public Property SelectedDirectory() As String
			Get
				Dim selectedItem As FolderListViewItem = Me.SelectedFolderListViewItem
				If selectedItem IsNot Nothing Then
					Return selectedItem.FullPath
				Else
					Return Nothing
				End If
			End Get
			Set
				' Tries the desktop-side walk first and, if it fails, the drive walk.
				' DirectoryChanged is raised once, after EndUpdate, with whatever ends up
				' selected. That may be the default drive if navigation failed.
				Me.updating = True
				BeginUpdate()
				Me.lastVirtual = True
				If Not Me.Drill(value) Then
					Me.lastVirtual = False
					Me.Drill(value)
				End If
				EndUpdate()
				Me.updating = False
				Dim selectedItem As FolderListViewItem = Me.SelectedFolderListViewItem
				If selectedItem IsNot Nothing Then
					RaiseEvent DirectoryChanged(selectedItem.FullPath)
				End If
			End Set
		End Property
		
		''' <summary>
		''' Gets the number of root items.
		''' </summary>
		Private ReadOnly Property RootItemCount() As Integer
			Get
				' Expected root count: one item per logical drive plus the desktop node. Renew and
				' RecreateRootItems compare Items.Count with this value to notice drives that were
				' added or removed.
				Return Directory.GetLogicalDrives.Length + 1
			End Get
		End Property
		
		''' <summary>
		''' Gets the standard path.
		''' </summary>
		Private ReadOnly Property DefaultDrivePath() As String
			Get
				' This is the root of the assembly location. For example, "C:\Samples\App.exe" gives
				' "C:\" (and "/opt/App.exe" gives "/"), which is compared with the root item texts.
				Return Path.GetPathRoot(Assembly.GetAssembly(Me.GetType).Location)
			End Get
		End Property
		
		''' <summary>
		''' Occurs when changed the current directory.
		''' </summary>
		Public Event DirectoryChanged As PathChangedDelegate
		
		''' <summary>
		''' Creates a new instance of the FolderListView class.
		''' </summary>
		Public Sub New()
			' In the designer the constructor stops before reading resources or drives, so the
			' list stays empty.
			If LicenseManager.UsageMode = LicenseUsageMode.Designtime Then
				Return
			End If
			
			BeginUpdate()
			
			Me.HideSelection = False
			Me.LayoutItemsDetails.ElementInnerPadding = New Padding(1)
			Me.LayoutItemsDetails.ImagePadding = New Padding(0)
			Me.MultiSelect = False
			
			Me.ImageList = New ImageList With { _
				.ColorDepth = ColorDepth.Depth32Bit, _
				.ImageSize = New System.Drawing.Size(16, 16) _
			}
			Me.ImageList.Images.AddStrip(Image.FromStream(System.Reflection.Assembly.GetAssembly(Me.GetType).GetManifestResourceStream(PathImageList)))
			
			EndUpdate(True)
			
			' Nothing is selected yet, so this builds the roots and selects the default drive.
			RefreshTree
		End Sub
		
		''' <summary>
		''' Renews the directory information in the tree.
		''' </summary>
		Public Sub Renew()
			' A changed drive count forces a full rebuild. Otherwise each expanded root is
			' rechecked. A True result means the tree was already rebuilt, so the loop stops
			' instead of walking replaced items.
			If Me.Items.Count <> RootItemCount Then
				RefreshTree
			Else
				Dim rootItem As FolderListViewItem
				For Each rootItem In Me.Items
					If rootItem.IsExpanded AndAlso Renew(rootItem) Then
						Exit For
					End If
				Next
			End If
		End Sub
		
		''' <summary>
		''' Refreshes the directory tree.
		''' </summary>
		Public Sub RefreshTree()
			' Remembers the selected path before the roots are recreated. The selection is lost
			' when Items is cleared.
			Me.updating = True
			
			BeginUpdate()
			
			Dim path As String = String.Empty
			Dim selectedItem As FolderListViewItem = Me.SelectedFolderListViewItem
			If selectedItem IsNot Nothing Then
				path = selectedItem.FullPath
			End If
			
			Dim oldItems As FolderListViewItem() = Nothing
			If Me.Items.Count <> 0 Then
				Dim k As Integer
				' The old roots are copied into an array because RecreateRootItems(True) clears
				' Items, and their expansion state is needed afterwards.
				ReDim oldItems(Me.Items.Count - 1)
				For k = 0 To oldItems.Length - 1
					oldItems(k) = CType(Me.Items(k), FolderListViewItem)
				Next
			End If
			
			Me.RecreateRootItems(True)
			
			Dim newItem As FolderListViewItem
			Dim i As Integer
			If oldItems IsNot Nothing Then
				For Each newItem In Me.Items
					For i = 0 To oldItems.Length - 1
						' Each new root is paired with the old root of the same text. For example,
						' with old roots Desktop, C:\ and D:\, when D:\ has gone only Desktop and
						' C:\ get their expansion restored.
						If String.Equals(newItem.Text, oldItems(i).Text, StringComparison.Ordinal) Then
							RefreshTree(oldItems(i), newItem)
						End If
					Next
				Next
			End If
			
			If path.Length <> 0 Then
				' Passes False so that Drill neither calls RefreshTree again nor touches the
				' updating flag, which this method owns.
				Me.Drill(path, False)
			Else
				Me.SelectDefaultDrive
			End If
			
			EndUpdate
			
			Me.updating = False
		End Sub
		
		''' <summary>
		''' Performs double click actions.
		''' </summary>
		''' <param name="e">Data that are linked to this event.</param>
		Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
			
			MyBase.OnDoubleClick(e)
			
			' Uses the item under the current mouse position. Only items with children are
			' toggled, and OnItemExpand loads the next level ahead so that folders with subfolders
			' have them.
			Dim item As BetterListViewItem = Me.GetItemAt(Me.PointToClient(Control.MousePosition))
			If item IsNot Nothing AndAlso item.ChildItems.Count <> 0 Then
				item.IsExpanded = item.IsExpanded Xor True
			End If
		End Sub
		
		''' <summary>
		''' Performs actions when the selection has changed.
		''' </summary>
		''' <param name="eventArgs">Data that are linked to this event.</param>
		Protected Overrides Sub OnSelectedItemsChanged(ByVal eventArgs As BetterListViewSelectedItemsChangedEventArgs)
			
			MyBase.OnSelectedItemsChanged(eventArgs)
			
			' Programmatic changes and deselection do no loading and raise no event.
			If Me.updating Then
				Return
			End If
			
			If eventArgs.SelectedItemsNew.Count = 0 Then
				Return
			End If
			
			Dim selectedFolderListViewItem As FolderListViewItem = CType(eventArgs.SelectedItemsNew(0), FolderListViewItem)
			Dim path As String = selectedFolderListViewItem.FullPath
			' The drive is named by the path's first character, so "D:\Data" checks drive "D". For
			' a drive that isn't ready, a message is shown and no event is raised.
			Dim driveInfo As New DriveInfo(path.Chars(0).ToString)
			
			If Not driveInfo.IsReady Then
				MessageBox.Show("Drive is not ready.", "Change Directory", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
				Return
			End If
			
			Me.lastVirtual = selectedFolderListViewItem.IsVirtual
			
			Dim success As Boolean = True
			' A root item reads its folders when it is selected while empty or collapsed. success
			' becomes False when listing fails, and then no event is raised.
			If Me.IsRootItem(selectedFolderListViewItem) Then
				If selectedFolderListViewItem.ChildItems.Count = 0 OrElse Not selectedFolderListViewItem.IsExpanded Then
					BeginUpdate()
					Me.UpdateItemIcon(selectedFolderListViewItem)
					success = Me.AddDirectories(selectedFolderListViewItem)
					EndUpdate()
				End If
			End If
			
			If success Then
				' Only keyboard, check box, mouse-move and mouse-up selections raise
				' DirectoryChanged. Other change modes leave announcing to the caller, as the
				' SelectedDirectory setter does.
				If eventArgs.SelectionChangeMode = BetterListViewSelectionChangeMode.KeyBoard OrElse _
					eventArgs.SelectionChangeMode = BetterListViewSelectionChangeMode.MouseCheckBox OrElse _
					eventArgs.SelectionChangeMode = BetterListViewSelectionChangeMode.MouseMove OrElse _
					eventArgs.SelectionChangeMode = BetterListViewSelectionChangeMode.MouseUp _
				Then
					RaiseEvent DirectoryChanged(selectedFolderListViewItem.FullPath)
				End If
			End If
		End Sub
		
		''' <summary>
		''' Performs actions when the item is expanded.
		''' </summary>
		''' <param name="eventArgs">Data that are linked to this event.</param>
		Protected Overrides Sub OnItemExpand(ByVal eventArgs As BetterListViewItemExpandEventArgs)
			
			MyBase.OnItemExpand(eventArgs)
			
			If Me.updating Then
				Return
			End If
			
			Dim item As FolderListViewItem = CType(eventArgs.Item, FolderListViewItem)
			BeginUpdate()
			Dim changed As Boolean = False
			Try
				' Reloads when the child count differs from the disk. For example, 3 child items
				' against 4 folders on disk triggers a reload. A listing error also counts as
				' changed, which skips the existence check below.
				If item.ChildItems.Count <> Directory.GetDirectories(item.FullPath).Length Then
					UpdateItemIcon(item)
					AddDirectories(item)
					changed = True
				End If
			Catch ex As IOException
				changed = True
			Catch ex As UnauthorizedAccessException
				changed = True
			End Try
			
			' The counts agree, but a child folder may have been renamed. One missing child
			' triggers a reload.
			If Not changed Then
				Dim subItem As FolderListViewItem
				For Each subItem In item.ChildItems
					If Not System.IO.Directory.Exists(subItem.FullPath) Then
						' A child folder that has gone (renamed or replaced) means the item's
						' folders changed: the item loads them again.
						UpdateItemIcon(item)
						AddDirectories(item)
						Exit For
					End If
				Next
			End If
			
			' Loads each child one level ahead. Children that have subfolders then already own
			' child items, which double click and collapse rely on. An expanded child keeps the
			' subtree that collapsing left it.
			For Each subItem As FolderListViewItem In item.ChildItems
				UpdateItemIcon(subItem)
				If Not subItem.IsExpanded Then
					AddDirectories(subItem)
				End If
			Next
			
			EndUpdate
		End Sub
		
		''' <summary>
		''' Performs actions when the items is collapsed.
		''' </summary>
		''' <param name="eventArgs">Data that are linked to this event.</param>
		Protected Overrides Sub OnItemCollapse(ByVal eventArgs As BetterListViewItemCollapseEventArgs)
			' Drops the grandchildren of each child that is not expanded. OnItemExpand then
			' reloads them fresh on the next expand. Expanded children keep their subtrees.
			MyBase.OnItemCollapse(eventArgs)
			
			If Me.updating Then
				Return
			End If
			
			BeginUpdate()
			Dim item As FolderListViewItem
			For Each item In eventArgs.Item.ChildItems
				If item.ChildItems.Count <> 0 AndAlso Not item.IsExpanded Then
					item.ChildItems.Clear()
				End If
			Next
			EndUpdate
		End Sub
		
		''' <summary>
		''' Performs actions when the control is clicked.
		''' </summary>
		''' <param name="mea">Data that are linked to this event.</param>
		Protected Overrides Sub OnMouseDown(ByVal mea As MouseEventArgs)
			
			' A click on a tree with no selection selects the default drive before the base class
			' handles the click. Focus then takes keyboard input.
			If Me.SelectedFolderListViewItem Is Nothing Then
				Me.SelectDefaultDrive
			End If
			
			MyBase.OnMouseDown(mea)
			
			Me.Focus
		End Sub
		
		''' <summary>
		''' Depth-first walk over the whole tree, collapsed branches included. Each checked item's
		''' path is added before its descendants' paths.
		''' </summary>
		Private Sub GetSelectedDirectories(ByVal items As BetterListViewItemCollection, ByRef directories As List(Of String))
			If items Is Nothing Then
				Return
			End If
			If items.Count = 0 Then
				Return
			End If
			Dim item As FolderListViewItem
			For Each item In items
				If item.Checked Then
					directories.Add(item.FullPath)
				End If
				Me.GetSelectedDirectories(item.ChildItems, directories)
			Next
		End Sub
		
		''' <summary>
		''' Returns True only after it has called RefreshTree, which tells callers to stop walking
		''' the replaced items. For example, an expanded item with 10 children whose folder now
		''' holds 11 subfolders causes a rebuild.
		''' </summary>
		Private Function Renew(ByVal item As FolderListViewItem) As Boolean
			Me.UpdateItemIcon(item)
			
			Try
				If Not Directory.Exists(item.FullPath) Then
					RefreshTree
					Return True
				End If
				
				If item.ChildItems.Count <> Directory.GetDirectories(item.FullPath).Length Then
					RefreshTree
					Return True
				End If
				
				If item.ChildItems.Count <> 0 AndAlso item.IsExpanded Then
					Dim subItem As FolderListViewItem
					For Each subItem In item.ChildItems
						If Me.Renew(subItem) Then
							Return True
						End If
					Next
				End If
			Catch ex As UnauthorizedAccessException
				RefreshTree
				Return True
			Catch ex As IOException
				RefreshTree
				Return True
			End Try
			
			Return False
		End Function
		
		''' <summary>
		''' Returns at once when the path is already selected. Otherwise it drills with refresh.
		''' </summary>
		Private Function Drill(ByVal path As String) As Boolean
			Dim selectedItem As FolderListViewItem = Me.SelectedFolderListViewItem
			If (selectedItem IsNot Nothing) AndAlso (selectedItem.FullPath = path) Then
				Return True
			Else
				Return Me.Drill(path, True)
			End If
		End Function
		
		''' <summary>
		''' Returns False for an empty path or for any segment that matches no item, and selects the
		''' default drive if nothing is selected. With refresh, the walk runs inside one update with
		''' updating set, and RefreshTree then rebuilds and reselects the path just reached.
		''' </summary>
		Private Function Drill(ByVal path As String, ByVal refresh As Boolean) As Boolean
			If String.IsNullOrEmpty(path) Then
				If Me.SelectedFolderListViewItem Is Nothing Then
					Me.SelectDefaultDrive
				End If
				Return False
			End If
			
			If refresh Then
				Me.updating = True
				BeginUpdate()
			End If
			
			Dim success As Boolean = False
			
			Dim info As BetterListViewItemCollection = Nothing
			If Me.lastVirtual Then
				path = IOUtils.NormalizePath(path, True, False)
				
				' Candidates are the first root item and its direct children, with the first root
				' item listed first.
				Dim items As New List(Of FolderListViewItem)
				items.Add(CType(Me.Items(0), FolderListViewItem))
				For Each subItem As FolderListViewItem In CType(Me.Items(0), FolderListViewItem).ChildItems
					items.Add(subItem)
				Next
				
				info = Nothing
				Dim item As FolderListViewItem
				For Each item In items
					Dim itemPath As String = IOUtils.NormalizePath(item.FullPath, True, False)
					' The first candidate whose normalized path occurs in the target wins. With
					' equal lengths it is an exact hit. Otherwise its folders are loaded and
					' expanded, and the first itemPath.Length characters are removed so that the
					' rest is walked beneath it.
					Dim index As Integer = path.IndexOf(itemPath)
					If index >= 0 Then
						If path.Length = itemPath.Length Then
							Me.SelectedFolderListViewItem = item
							success = True
						Else
							If item.ChildItems.Count = 0 Then
								Me.AddDirectories(item)
							End If
							item.IsExpanded = True
							info = item.ChildItems
							path = path.Remove(0, itemPath.Length)
						End If
						Exit For
					End If
				Next
				
				' No candidate matched, so the desktop-side walk fails before the drive walk is
				' tried.
				If Not success AndAlso info Is Nothing Then
					If refresh Then
						EndUpdate
						Me.updating = False
					End If
					If Me.SelectedFolderListViewItem Is Nothing Then
						Me.SelectDefaultDrive
					End If
					Return False
				End If
				
				If path.Length <> 0 AndAlso Not info Is Nothing Then
					' PathSeparator and both directory separators split the rest. Empty tokens,
					' such as the one left by a leading separator, are dropped.
					Dim tokens As String() = path.Split(System.IO.Path.PathSeparator, System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
					Dim list As New List(Of String)()
					Dim token As String
					For Each token In tokens
						If token.Length <> 0 Then
							list.Add(token)
						End If
					Next
					tokens = list.ToArray
					
					Dim i As Integer
					Dim index As Integer
					Dim k As Integer
					For i = 0 To tokens.Length - 1
						index = -1
						For k = 0 To info.Count - 1
							' The match ignores case. The loop doesn't stop early, so when names
							' collide the last matching child is used.
							If String.Equals(info(k).Text.ToUpperInvariant, tokens(i).ToUpperInvariant, StringComparison.Ordinal) Then
								index = k
							End If
						Next
						If index = -1 Then
							If refresh Then
								EndUpdate
								Me.updating = False
							End If
							If Me.SelectedFolderListViewItem Is Nothing Then
								Me.SelectDefaultDrive
							End If
							Return False
						
						' Last item
						ElseIf i = tokens.Length - 1 Then
							Me.SelectedFolderListViewItem = CType(info(index), FolderListViewItem)
							success = True
							
						' Tree expanding
						Else
							If CType(info(index), FolderListViewItem).ChildItems.Count = 0 Then
								Me.AddDirectories(CType(info(index), FolderListViewItem))
							End If
							info(index).IsExpanded = True
							info = CType(info(index), FolderListViewItem).ChildItems
						End If
					Next
				End If
			End If
			
			' Splitting on the volume separator turns "C:\Windows\System32" into "C", "Windows",
			' "System32". The first token is matched only against the first character of each root
			' item's text. Where the root has no letter ("/usr/lib"), the root itself is the first
			' token, so it matches the "/" root item.
			If Not success Then
				Dim partitions As String() = path.Split(System.IO.Path.PathSeparator, System.IO.Path.VolumeSeparatorChar, System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
				Dim partitionList As New List(Of String)()
				' Applies only where the volume and directory separators are the same character.
				' There, splitting removes the leading root, so it is added back by hand.
				If path.StartsWith(System.IO.Path.DirectorySeparatorChar) AndAlso System.IO.Path.VolumeSeparatorChar = System.IO.Path.DirectorySeparatorChar Then
					partitionList.Add(System.IO.Path.DirectorySeparatorChar.ToString())
				End If
				Dim partition As String
				For Each partition In partitions
					If partition.Length <> 0 Then
						partitionList.Add(partition)
					End If
				Next
				partitions = partitionList.ToArray
				' Non-forced, so the roots are rebuilt only when the drive count has changed. A
				' newly mounted drive can then be found.
				Me.RecreateRootItems(False)
				
				Dim items As BetterListViewItemCollection = Me.Items
				Dim k As Integer
				Dim i As Integer
				Dim j As Integer
				For k = 0 To partitions.Length - 1
					i = -1
					If k = 0 Then
						For j = 0 To items.Count - 1
							Dim c As Char = items(j).Text.Chars(0)
							If String.Equals(c.ToString.ToUpperInvariant, partitions(k).Chars(0).ToString.ToUpperInvariant, StringComparison.Ordinal) Then
								i = j
								Exit For
							End If
						Next
					Else
						For j = 0 To items.Count - 1
							If String.Equals(items(j).Text.ToUpperInvariant, partitions(k).ToUpperInvariant, StringComparison.Ordinal) Then
								i = j
								Exit For
							End If
						Next
					End If
					If i = -1 Then
						If refresh Then
							EndUpdate
							Me.updating = False
						End If
						If Me.SelectedFolderListViewItem Is Nothing Then
							Me.SelectDefaultDrive
						End If
						Return False
					
					Else
						' The last token selects its item. Every earlier token loads its folders
						' if they are empty, expands, and moves the search into its children.
						If k = partitions.Length - 1 Then
							Me.SelectedFolderListViewItem = CType(items(i), FolderListViewItem)
						Else
							If CType(items(i), FolderListViewItem).ChildItems.Count = 0 Then
								Me.AddDirectories(CType(items(i), FolderListViewItem))
							End If
							CType(items(i), FolderListViewItem).IsExpanded = True
							items = CType(items(i), FolderListViewItem).ChildItems
						End If
					End If
				Next
			End If
			
			' With refresh, RefreshTree rebuilds the tree and reselects the path that was just
			' selected. Without it, ending with no selection counts as failure, and the default
			' drive is selected instead.
			If refresh Then
				Me.RefreshTree
				EndUpdate
				Me.updating = False
			Else
				If Me.SelectedFolderListViewItem Is Nothing Then
					Me.SelectDefaultDrive
					Return False
				End If
			End If
			
			Return True
		End Function
		
		''' <summary>
		''' Selects the root whose text equals the assembly's drive root, ignoring case, and loads
		''' its folders first. When no root matches, nothing is selected.
		''' </summary>
		Private Sub SelectDefaultDrive()
			Dim item As FolderListViewItem
			For Each item In Me.Items
				If String.Equals(item.Text.ToUpperInvariant, Me.DefaultDrivePath.ToUpperInvariant, StringComparison.Ordinal) Then
					If item.ChildItems.Count = 0 Then
						Me.AddDirectories(item)
					End If
					Me.SelectedFolderListViewItem = item
					Return
				End If
			Next
		End Sub
		
		''' <summary>
		''' Roots are recognized by icon: the desktop icon or any drive icon. The special folders
		''' under the desktop have other icons, so they are not treated as roots.
		''' </summary>
		Private Function IsRootItem(ByVal item As FolderListViewItem) As Boolean
			If item.Icon <> FolderIcon.RemovableDisk1 AndAlso _
				item.Icon <> FolderIcon.RemovableDisk2 AndAlso _
				item.Icon <> FolderIcon.LocalDisk AndAlso _
				item.Icon <> FolderIcon.NetworkDrive AndAlso _
				item.Icon <> FolderIcon.CompactDisk AndAlso _
				item.Icon <> FolderIcon.RamDisk AndAlso _
				item.Icon <> FolderIcon.Desktop Then
				Return False
			End If
			Return True
		End Function
		
		Private Sub RecreateRootItems(ByVal forced As Boolean)
			' Without forced, the roots are kept while their count matches RootItemCount. The
			' desktop node always gets the same four special-folder children, and drives follow in
			' GetDrives order.
			If (Not forced) AndAlso (Me.RootItemCount = Me.Items.Count) Then
				Return
			End If
			Me.Items.Clear
			
			Dim desktopItem As FolderListViewItem = New FolderListViewItem(Environment.SpecialFolder.DesktopDirectory, FolderIcon.Desktop)
			desktopItem.ChildItems.AddRange(New BetterListViewItem() { _
						New FolderListViewItem(Environment.SpecialFolder.Favorites, FolderIcon.Favorites), _
						New FolderListViewItem(Environment.SpecialFolder.MyMusic, FolderIcon.MyMusic), _
						New FolderListViewItem(Environment.SpecialFolder.MyPictures, FolderIcon.MyPictures), _
						New FolderListViewItem(Environment.SpecialFolder.Personal, FolderIcon.Personal) _
					})
			Me.Items.Add(desktopItem)
			
			Dim drive As DriveInfo
			Dim icon As FolderIcon
			For Each drive In System.IO.DriveInfo.GetDrives
				Select Case drive.DriveType
					Case DriveType.Removable
						' For example, "A:\" gets RemovableDisk1 and "E:\" gets RemovableDisk2.
						If drive.Name.ToUpperInvariant.IndexOf("A") >= 0 Then
							icon = FolderIcon.RemovableDisk1
						Else
							icon = FolderIcon.RemovableDisk2
						End If
					Case DriveType.Network
						icon = FolderIcon.NetworkDrive
					Case DriveType.CDRom
						icon = FolderIcon.CompactDisk
					Case DriveType.Ram
						icon = FolderIcon.RamDisk
					Case Else
						icon = FolderIcon.LocalDisk
				End Select
				Me.Items.Add(New FolderListViewItem(drive.Name, icon, icon))
			Next
		End Sub
		
		''' <summary>
		''' A root the user never opened stays unloaded. Otherwise the new item reads its folders,
		''' and if the old item was expanded, each new child is paired with an old child and treated
		''' the same way. New children with no old match get their own level loaded.
		''' </summary>
		Private Sub RefreshTree(ByVal oldItem As FolderListViewItem, ByVal newItem As FolderListViewItem)
			If (oldItem IsNot Nothing) AndAlso Me.IsRootItem(oldItem) AndAlso oldItem.ChildItems.Count = 0 Then
				Return
			End If
			Me.UpdateItemIcon(newItem)
			Me.AddDirectories(newItem)
			
			If (oldItem IsNot Nothing) AndAlso oldItem.ChildItems.Count <> 0 AndAlso oldItem.IsExpanded AndAlso newItem.ChildItems.Count <> 0 Then
				Dim list As New List(Of FolderListViewItem)()
				Dim oldSub As FolderListViewItem
				For Each oldSub In oldItem.ChildItems
					list.Add(oldSub)
				Next
				
				Dim index As Integer
				Dim newSub As FolderListViewItem
				For Each newSub In newItem.ChildItems
					' List.BinarySearch needs the old children to be ordered by the items' own
					' comparison. AddDirectories adds them in sorted path order.
					index = list.BinarySearch(newSub)
					If (index >= 0) AndAlso (index < list.Count) Then
						Me.RefreshTree(list(index), newSub)
					Else
						Me.AddDirectories(newSub)
					End If
				Next
				
				If oldItem.IsExpanded Then
					newItem.IsExpanded = True
				End If
			End If
		End Sub
		
		''' <summary>
		''' The desktop node keeps its fixed children and reports success. Otherwise the children
		''' are cleared first, so a listing error returns False and leaves the item with no
		''' children.
		''' </summary>
		Private Function AddDirectories(ByVal item As FolderListViewItem) As Boolean
			If item.IsSpecialNode AndAlso item.SpecialFolder = Environment.SpecialFolder.DesktopDirectory Then
				Return True
			End If
			
			Dim added As New ArrayList()
			item.ChildItems.Clear
			Dim directories As String()
			Try
				directories = System.IO.Directory.GetDirectories(item.FullPath)
			Catch ex As UnauthorizedAccessException
				Return False
			Catch ex As IOException
				Return False
			End Try
			
			' Sorting the full paths makes the children appear in name order within the one parent
			' folder.
			Array.Sort(directories)
			
			Dim directory As String
			Dim index As Integer
			Dim newDirectory As FolderListViewItem
			For Each directory In directories
				index = added.BinarySearch(Path.GetFileName(directory))
				If index >= 0 AndAlso index < added.Count Then
					item.ChildItems.Add(added(index))
				Else
					newDirectory = New FolderListViewItem(Path.GetFileName(directory), FolderIcon.DirectoryClosed, FolderIcon.DirectoryOpened)
					item.ChildItems.Add(newDirectory)
					Me.UpdateItemIcon(newDirectory)
				End If
			Next
			
			Return True
		End Function
		
		''' <summary>
		''' Roots and special folders keep their own image. A plain folder shows its opened icon
		''' when expanded and its closed icon otherwise.
		''' </summary>
		Private Sub UpdateItemIcon(ByVal node As FolderListViewItem)
			If Not Me.IsRootItem(node) Then
				If node.IsSpecialNode Then
					Return
				End If
				node.ImageIndex = IIf(node.IsExpanded, CType(node.IconExpanded, Integer), CType(node.Icon, Integer))
			End If
		End Sub
		
	End Class
	
End Namespace
