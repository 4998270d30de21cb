' Builds a two-pane file explorer: a folder view on one side and a file list showing the selected
' folder's contents. A directory change in the folder view rebuilds the file list through
' RefreshFileList. A folder double-clicked in the file list only moves the folder view's
' selection; this handler never rebuilds the file list directly. Two radio buttons switch the file
' list between Details and List modes. The folder and file icons are loaded once in the
' constructor and shared by every item added.
#Region "Using directives"
Imports System.ComponentModel
Imports System.Reflection
#End Region

Namespace ComponentOwl.BetterListView.Samples.VB
	<ToolboxItem(False)>
	Friend NotInheritable Partial Class FileExplorerSampleContentControl
		Inherits UserControl

#Region "Constants"

		''' <summary>
		''' These must match the embedded resource names exactly, or GetManifestResourceStream
		''' returns Nothing and loading the icons fails.
		''' </summary>
		Private Const PathIconFolder As String = "ComponentOwl.BetterListView.Samples.VB.icon-folder.png"

		Private Const PathIconFile As String = "ComponentOwl.BetterListView.Samples.VB.icon-file.png"

#End Region

#Region "Locals"

        ''' <summary>
        ''' Assigned only in the constructor, so it stays Nothing when the control is created in
        ''' design mode.
        ''' </summary>
        Private ReadOnly iconFolder As Image

        Private ReadOnly iconFile As Image

#End Region

#Region "Properties"

        ''' <summary>
        ''' Exposes the file pane so a hosting control can use it as its main list view.
        ''' </summary>
        Public ReadOnly Property ListView() As BetterListView
            Get
                Return fileListView
            End Get
        End Property

#End Region

#Region "Constructors"

        Public Sub New()
            InitializeComponent()
            ' In the designer, stop after InitializeComponent so no resources are read, no
            ' handlers are attached and no directory is listed.
            If LicenseManager.UsageMode = LicenseUsageMode.Designtime Then
                Return
            End If
            iconFolder = Image.FromStream(Assembly.GetAssembly(Me.[GetType]()).GetManifestResourceStream(PathIconFolder))
            iconFile = Image.FromStream(Assembly.GetAssembly(Me.[GetType]()).GetManifestResourceStream(PathIconFile))
            ' Opens the first root node at startup so the tree is not shown fully collapsed.
            folderListView.Items(0).IsExpanded = True
            AddHandler folderListView.DirectoryChanged, New PathChangedDelegate(AddressOf Me.FolderListViewOnDirectoryChanged)
            AddHandler fileListView.DirectoryChanged, New PathChangedDelegate(AddressOf Me.FileListViewOnDirectoryChanged)
            ' Set before UpdateFileListView so the initial mode is Details, overriding the List
            ' default that FileListView sets.
            radioButtonViewDetails.Checked = True
            ' Groups the view switch and the first fill into one update; RefreshFileList nests its
            ' own Begin/End pair inside this one.
            fileListView.BeginUpdate()
            Me.UpdateFileListView()
            Me.RefreshFileList(folderListView.SelectedDirectory)
            fileListView.EndUpdate()
        End Sub

#End Region

#Region "Event handlers"

        Private Sub FolderListViewOnDirectoryChanged(path As String)
            Me.RefreshFileList(path)
        End Sub

        ''' <summary>
        ''' The selected node may be Nothing if the path has no matching item, so expanding is
        ''' skipped in that case.
        ''' </summary>
        Private Sub FileListViewOnDirectoryChanged(path As String)
            folderListView.BeginUpdate()
            folderListView.SelectedDirectory = path
            Dim item As FolderListViewItem = folderListView.SelectedFolderListViewItem
            If item IsNot Nothing Then item.IsExpanded = True
            folderListView.EndUpdate()
        End Sub

		''' <summary>
		''' Both radio buttons call the same method because it reads only
		''' radioButtonViewDetails.Checked.
		''' </summary>
		Private Sub RadioButtonViewDetailsOnClick(sender As Object, e As EventArgs)
			Me.UpdateFileListView()
		End Sub

		Private Sub RadioButtonViewListOnClick(sender As Object, e As EventArgs)
			Me.UpdateFileListView()
		End Sub

#End Region

#Region "Utility methods"

        Private Sub UpdateFileListView()
            fileListView.View = If(radioButtonViewDetails.Checked, BetterListViewView.Details, BetterListViewView.List)
        End Sub

        ''' <summary>
        ''' Clears and rebuilds the list, adding folders first and then files. A path that cannot be
        ''' read gives an empty list instead of an exception.
        ''' </summary>
        Private Sub RefreshFileList(path As String)
            fileListView.BeginUpdate()
            fileListView.Items.Clear()
            Dim files As String(), directories As String()
            Try
                directories = IO.Directory.GetDirectories(path)
            Catch ex As IO.IOException
                ' A bound of -1 creates a zero-length array, so the loop below adds nothing.
                directories = New String(-1) {}
            Catch ex As UnauthorizedAccessException
                directories = New String(-1) {}
            End Try
            For Each dir As String In directories
                Dim item As BetterListViewItem = New FileListViewItem(iconFolder, IO.Path.GetFileName(dir), dir, True)
                ' Folders get only an Extension cell, for example ".b" for a folder named "a.b",
                ' so their Size and Date cells stay empty.
                item.SubItems.Add(New BetterListViewSubItem() With {
                    .Text = IO.Path.GetExtension(dir)
                })
                fileListView.Items.Add(item)
            Next

            Try
                files = IO.Directory.GetFiles(path)
            Catch ex As IO.IOException
                files = New String(-1) {}
            Catch ex As UnauthorizedAccessException
                files = New String(-1) {}
            End Try
            For Each file As String In files
                Dim fileInfo As IO.FileInfo
                ' A file that cannot be inspected is skipped, and the rest are still listed.
                Try
                    fileInfo = New IO.FileInfo(file)
                Catch ex As Security.SecurityException
                    Continue For
                Catch ex As UnauthorizedAccessException
                    Continue For
                End Try
                Dim item As BetterListViewItem = New FileListViewItem(iconFile, fileInfo.Name, file, False)
                item.SubItems.Add(New BetterListViewSubItem() With {
                    .Text = fileInfo.Extension
                })
                ' Key holds the raw byte count as a Long, while Text holds the formatted size
                ' string.
                item.SubItems.Add(New BetterListViewSubItem() With {
                    .AlignHorizontal = TextAlignmentHorizontal.Center,
                    .Key = fileInfo.Length,
                    .Text = IOUtils.GetSizeString(fileInfo.Length)
                })
                ' Key keeps the full creation DateTime, while Text shows only the culture's short
                ' date.
                item.SubItems.Add(New BetterListViewSubItem() With {
                    .AlignHorizontal = TextAlignmentHorizontal.Center,
                    .Key = fileInfo.CreationTime,
                    .Text = fileInfo.CreationTime.ToShortDateString()
                })
                fileListView.Items.Add(item)
            Next
            fileListView.EndUpdate()
        End Sub

#End Region

    End Class
End Namespace
