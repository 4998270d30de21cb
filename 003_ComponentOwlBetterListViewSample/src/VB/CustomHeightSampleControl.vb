' Fills a list with one default-height item, followed by centred items whose CustomHeight runs
' from 20 to 65 pixels. It then selects all of them and passes the list to SetControls.
Imports ComponentOwl.BetterListView
Imports ComponentOwl.Samples


Namespace ComponentOwl.BetterListView.Samples.VB

    <System.ComponentModel.ToolboxItem(False)> _
    <SampleControl("Custom Item Height", "Other features", "How to create items with custom height.", SampleOptions.SkipControlsTree)> _
    Friend NotInheritable Class CustomHeightSampleControl
        Inherits SampleControl

        Public Sub New()
            Dim listView = New BetterListView()
            listView.BeginUpdate()

            listView.Items.Add( _
                New BetterListViewItem("default height") With {.AlignHorizontal = TextAlignmentHorizontal.Center})

            ' Stepping by 5 from 20 to 65 inclusive creates ten items, so the list holds eleven in
            ' total.
            For itemHeight As Integer = 20 To 65 Step 5
                listView.Items.Add( _
                    New BetterListViewItem() With {.AlignHorizontal = TextAlignmentHorizontal.Center, .CustomHeight = itemHeight, .Text = String.Format("{0}  pixels", itemHeight)})
            Next

            ' Selecting every item highlights each row, which shows its height.
            listView.SelectedItems.Set(listView.Items)

            listView.AutoSizeItemsInDetailsView = True
            listView.HideSelectionMode = BetterListViewHideSelectionMode.KeepSelection

            listView.EndUpdate()

            MyBase.SetControls(listView, Nothing, Nothing)
        End Sub

    End Class

End Namespace
