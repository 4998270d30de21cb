' Sets up BetterListView as the file pane, with four sortable columns and a comparer that places
' folders before files. A double-click on a folder item raises DirectoryChanged with that folder's
' path, and the list does not navigate on its own.
#Region "Using directives"
Imports System.ComponentModel
#End Region

Namespace ComponentOwl.BetterListView.Samples.VB
	Friend NotInheritable Class FileListView
		Inherits BetterListView

#Region "Events"

       Public Event DirectoryChanged As PathChangedDelegate

#End Region

#Region "Constructors"

        Public Sub New()
            ' In design mode the list keeps its default setup, with no columns or comparer.
            If LicenseManager.UsageMode = LicenseUsageMode.Designtime Then
                Return
            End If
            BeginUpdate()
            ColumnsDisplayMode = BetterListViewColumnHeaderDisplayMode.ShowDetails
            HideSelection = False
            ' Sorting by any column puts folders before files, because FileListViewItemComparer
            ' checks that first.
            ItemComparer = New FileListViewItemComparer()
            LayoutItemsDetails.ElementInnerPadding = New Padding(1)
            LayoutItemsDetails.ImagePadding = New Padding(0)
            View = BetterListViewView.List
            Columns.AddRange(New BetterListViewColumnHeader() {New BetterListViewColumnHeader("Name", 128), New BetterListViewColumnHeader("Extension", 64), New BetterListViewColumnHeader("Size", 72), New BetterListViewColumnHeader("Date", 80)})
            Dim column As BetterListViewColumnHeader
            For Each column In Columns
                column.Style = BetterListViewColumnHeaderStyle.Sortable
            Next
            EndUpdate(True)
        End Sub

#End Region

#Region "Event handlers"

        Protected Overrides Sub OnDoubleClick(eventArgs As EventArgs)
			MyBase.OnDoubleClick(eventArgs)
			' Hit-tests the current mouse position in client coordinates; a double-click on empty
			' space finds no item and returns.
			Dim item As BetterListViewItem = Me.GetItemAt(Me.PointToClient(Control.MousePosition))
			If item Is Nothing Then
				Return
			End If
            ' DirectCast requires every item to be a FileListViewItem; double-clicks on files
            ' raise nothing.
            Dim fileItem As FileListViewItem = DirectCast(item, FileListViewItem)
            If fileItem.IsFolder Then RaiseEvent DirectoryChanged(fileItem.Path)
        End Sub

#End Region

    End Class
End Namespace
