' Holds a list item's full path and folder flag, both fixed at construction. FileListView reads
' them to decide whether a double-click navigates, and the comparer reads the flag to place
' folders first.
Namespace ComponentOwl.BetterListView.Samples.VB
	Friend NotInheritable Class FileListViewItem
		Inherits BetterListViewItem

#Region "Locals"

		Private ReadOnly m_path As String

		Private ReadOnly m_isFolder As Boolean

#End Region

#Region "Properties"

		Public ReadOnly Property Path() As String
			Get
				Return Me.m_path
			End Get
		End Property

		Public ReadOnly Property IsFolder() As Boolean
			Get
				Return Me.m_isFolder
			End Get
		End Property

#End Region

#Region "Constructors"

		Public Sub New(image As Image, text As String, path As String, isFolder As Boolean)
			Me.m_path = path
            Me.m_isFolder = isFolder
            Me.Image = image
            Me.Text = text
		End Sub

#End Region

	End Class
End Namespace
