' Sorts folders ahead of files and leaves ordering within each group to the base comparer. If
' either item is Nothing, the base comparer decides alone.
Namespace ComponentOwl.BetterListView.Samples.VB
Friend NotInheritable Class FileListViewItemComparer
    Inherits BetterListViewItemComparer

    Public Sub New()
    End Sub

    Public Overrides Function Compare(itemA As BetterListViewItem, itemB As BetterListViewItem) As Integer
        If itemA IsNot Nothing AndAlso itemB IsNot Nothing Then
            Dim a = If(CType(itemA, FileListViewItem).IsFolder, 0, 1)
            Dim b = If(CType(itemB, FileListViewItem).IsFolder, 0, 1)
            ' A folder compared with a file gives 0.CompareTo(1) = -1, so the folder sorts first;
            ' two folders give 0 and fall through to the base comparer.
            Dim result = a.CompareTo(b)
            If result <> 0 Then
                Return result
            End If
        End If
        Return MyBase.Compare(itemA, itemB)
    End Function
End Class
End Namespace
