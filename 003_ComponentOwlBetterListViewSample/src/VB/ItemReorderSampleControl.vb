' Builds a grouped, multi-level BetterListView with item reordering turned on, so items can be
' dragged within the tree and between groups. Six top-level items are split between two groups,
' and some of them have children and grandchildren. No options control is supplied.
Imports ComponentOwl.Samples

Namespace ComponentOwl.BetterListView.Samples.VB

<System.ComponentModel.ToolboxItem(False)> _
<SampleControl("Item Reordering", "Main features", _
    "Changing item order by dragging items between themselves even within hierarchy and groups (if available).", SampleOptions.Default)> _
Friend NotInheritable Class ItemReorderSampleControl
    Inherits SampleControl

    '
    ' Constructors
    '

    Public Sub New()
        Dim listView As New BetterListView
        ' Items, groups and settings are all applied between BeginUpdate and EndUpdate as one
        ' batch.
        listView.BeginUpdate()

        ' Setup groups
        listView.Groups.AddRange(New BetterListViewGroup() {New BetterListViewGroup("First Group"), _
                                                            New BetterListViewGroup("Second Group")})

        ' Setup items
        listView.Items.AddRange(New BetterListViewItem() {
            New BetterListViewItem("Alpha item"), _
            New BetterListViewItem("Bravo item"), _
            New BetterListViewItem("Charlie item"), _
            New BetterListViewItem("Delta item"), _
            New BetterListViewItem("Echo item"), _
            New BetterListViewItem("Foxtrot item")
        })
        ' Children go under the second top-level item (Bravo) and the fourth (Delta). Delta's
        ' second child (Kilo) gets a third level below that.
        listView.Items(1).ChildItems.AddRange(New BetterListViewItem() {
            New BetterListViewItem("Golf item"), _
            New BetterListViewItem("Hotel item"), _
            New BetterListViewItem("India item")
        })
        listView.Items(3).ChildItems.AddRange(New BetterListViewItem() {
            New BetterListViewItem("Juliet item"), _
            New BetterListViewItem("Kilo item"), _
            New BetterListViewItem("Lima item")
        })
        listView.Items(3).ChildItems(1).ChildItems.AddRange(New BetterListViewItem() {
            New BetterListViewItem("Mike item"), _
            New BetterListViewItem("November item"), _
            New BetterListViewItem("Oscar item")
        })

        ' Assign items to groups
        listView.Groups(0).Items.AddRange(New BetterListViewItem() {listView.Items(0), _
                                                                    listView.Items(2), _
                                                                    listView.Items(3), _
                                                                    listView.Items(4), _
                                                                    listView.Items(5)})
        ' The second group starts with just the Bravo item, which has three children.
        listView.Groups(1).Items.AddRange(New BetterListViewItem() {listView.Items(1)})

        listView.AutoSizeItemsInDetailsView = True
        ' Turns on drag-and-drop reordering among the items.
        listView.ItemReorderMode = BetterListViewItemReorderMode.Enabled
        ' Empty groups stay on screen, for example if every item is dragged out of the second
        ' group.
        listView.ShowEmptyGroups = True
        listView.ShowGroups = True
        listView.View = BetterListViewView.Details
        listView.EndUpdate()

        ' Only the list is passed in. The other two slots are Nothing, so this sample has no
        ' options panel.
        SetControls(listView, Nothing, Nothing)
    End Sub

End Class

End Namespace
