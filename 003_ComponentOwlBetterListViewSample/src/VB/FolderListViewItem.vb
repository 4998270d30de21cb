Imports System.IO

Namespace ComponentOwl.BetterListView.Samples.VB

	''' <summary>
	'''  A folder in FolderListView: a drive, a special folder or a plain folder. Items order by
	'''  name, as AddDirectories adds them. A folder starts collapsed: FolderListView loads the
	'''  folders below its children when it is expanded (OnItemExpand).
	''' </summary>
	Friend NotInheritable Class FolderListViewItem
		Inherits BetterListViewItem
		Implements IComparable(Of FolderListViewItem)

		Private ReadOnly m_icon As FolderIcon
		Private ReadOnly m_iconExpanded As FolderIcon
		Private ReadOnly m_isSpecialNode As Boolean
		Private ReadOnly m_specialFolder As Environment.SpecialFolder

		''' <summary>
		'''  A special folder (the desktop and its children), named after its folder on disk.
		''' </summary>
		Public Sub New(ByVal specialFolder As Environment.SpecialFolder, ByVal icon As FolderIcon)
			MyBase.New(GetSpecialFolderName(specialFolder))
			Me.m_icon = icon
			Me.m_iconExpanded = icon
			Me.m_isSpecialNode = True
			Me.m_specialFolder = specialFolder
			Me.ImageIndex = CType(icon, Integer)
			Me.IsExpanded = False
		End Sub

		''' <summary>
		'''  A drive (text is its root path) or a plain folder (text is its name).
		''' </summary>
		Public Sub New(ByVal text As String, ByVal icon As FolderIcon, ByVal iconExpanded As FolderIcon)
			MyBase.New(text)
			Me.m_icon = icon
			Me.m_iconExpanded = iconExpanded
			Me.ImageIndex = CType(icon, Integer)
			Me.IsExpanded = False
		End Sub

		''' <summary>
		'''  Path of a special folder; parent path plus text otherwise (a root's text is its path).
		''' </summary>
		Public ReadOnly Property FullPath() As String
			Get
				If Me.m_isSpecialNode Then
					Return GetSpecialFolderPath(Me.m_specialFolder)
				End If
				Dim parent As FolderListViewItem = TryCast(Me.ParentItem, FolderListViewItem)
				If parent Is Nothing Then
					Return Me.Text
				End If
				Return Path.Combine(parent.FullPath, Me.Text)
			End Get
		End Property

		Public ReadOnly Property Icon() As FolderIcon
			Get
				Return Me.m_icon
			End Get
		End Property

		Public ReadOnly Property IconExpanded() As FolderIcon
			Get
				Return Me.m_iconExpanded
			End Get
		End Property

		''' <summary>
		'''  True for a special folder and every folder below one (the desktop tree).
		''' </summary>
		Public ReadOnly Property IsVirtual() As Boolean
			Get
				If Me.m_isSpecialNode Then
					Return True
				End If
				Dim parent As FolderListViewItem = TryCast(Me.ParentItem, FolderListViewItem)
				Return parent IsNot Nothing AndAlso parent.IsVirtual
			End Get
		End Property

		Public ReadOnly Property IsSpecialNode() As Boolean
			Get
				Return Me.m_isSpecialNode
			End Get
		End Property

		Public ReadOnly Property SpecialFolder() As Environment.SpecialFolder
			Get
				Return Me.m_specialFolder
			End Get
		End Property

		''' <summary>
		'''  Orders by name in the current culture, the order of Array.Sort in AddDirectories.
		''' </summary>
		Public Function CompareTo(ByVal other As FolderListViewItem) As Integer Implements IComparable(Of FolderListViewItem).CompareTo
			If other Is Nothing Then
				Return 1
			End If
			Return String.Compare(Me.Text, other.Text, StringComparison.CurrentCulture)
		End Function

		''' <summary>
		'''  A system without the folder (Mono has no Favorites) gets a path below the user profile
		'''  that does not exist, so reading it fails as a missing folder rather than an empty path.
		''' </summary>
		Private Shared Function GetSpecialFolderPath(ByVal specialFolder As Environment.SpecialFolder) As String
			Dim folderPath As String = Environment.GetFolderPath(specialFolder)
			If folderPath.Length = 0 Then
				folderPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), specialFolder.ToString())
			End If
			Return folderPath
		End Function

		Private Shared Function GetSpecialFolderName(ByVal specialFolder As Environment.SpecialFolder) As String
			Return Path.GetFileName(GetSpecialFolderPath(specialFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar))
		End Function

	End Class

End Namespace
