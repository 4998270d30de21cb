' Builds a two-column list of three products, each with parts under it, then changes the shown
' labels through the FormatItem event while the stored item text stays as it is. Each part's count
' is kept twice: as the quantity sub-item's text and as an integer Key, which the handler adds up
' for the product rows. Expanding, collapsing and the options check box all call
' RefreshDisplayText so the labels follow the current state. Double-clicking an item toggles
' whether it is expanded.
Imports System.Drawing
Imports ComponentOwl.Samples

Namespace ComponentOwl.BetterListView.Samples.VB

<System.ComponentModel.ToolboxItem(False)> _
<SampleControl("Item/Sub-Item Formatting", "Other features", _
    "How to format item and sub-item labels with custom text.", SampleOptions.Default)> _
Friend NotInheritable Class ItemFormatSampleControl
    Inherits SampleControl

    '
    ' Constructors
    '

    Public Sub New()
        MyBase.New(512, 256, False)

        Dim listView As New BetterListView()
        ' Held in update mode until EndUpdate below, so building the columns, items, fonts and
        ' handlers forms one batch of changes.
        listView.BeginUpdate()

        listView.Columns.AddRange(New BetterListViewColumnHeader() { _
                New BetterListViewColumnHeader("Item", 320) With {.Style = BetterListViewColumnHeaderStyle.Clickable}, _
                New BetterListViewColumnHeader("Quantity", 64) With {.Style = BetterListViewColumnHeaderStyle.Clickable} _
            })
        ' Products are created with quantity 0. Their shown quantity is the sum of their
        ' children's keys, computed in ListViewFormatItem.
        listView.Items.AddRange(New BetterListViewItem() { _
                CreateItem("Acme Ultrabook ABC-123", 0), _
                CreateItem("Acme Tennis Racquet", 0), _
                CreateItem("Acme Camping Stove", 0) _
            })
        ' Keys 1, 2 and 1, so this product shows "4 pcs" when formatting is on. The next two
        ' products add up to 7 and 3.
        listView.Items(0).ChildItems.AddRange(New BetterListViewItem() { _
                CreateItem("laptop", 1), _
                CreateItem("battery pack", 2), _
                CreateItem("protective case", 1) _
            })
        listView.Items(1).ChildItems.AddRange(New BetterListViewItem() { _
                CreateItem("racquet", 1), _
                CreateItem("tennis balls", 6) _
            })
        listView.Items(2).ChildItems.AddRange(New BetterListViewItem() { _
                CreateItem("stove", 1), _
                CreateItem("refill cartridge", 2) _
            })
        ' Only the first product keeps its default expansion state, so the "(double-click to
        ' expand)" hint shows on the other two.
        listView.Items(1).IsExpanded = False
        listView.Items(2).IsExpanded = False

        ' Setup formatting
        Dim defaultFont As Font = WinFormsUtils.CreateFont()
        ' One italic copy of the default font is shared by every child item.
        Dim childItemFont As Font = New Font(defaultFont, FontStyle.Italic)
        For Each item As BetterListViewItem In listView
            ' Level 0 marks top-level product rows. Anything deeper is a part row.
            If item.Level = 0 Then
                item.IsBold = True
            Else
                item.Font = childItemFont
                ' Part rows can't be selected.
                item.Selectable = False
            End If
        Next item

        listView.AutoSizeItemsInDetailsView = True
        listView.Font = defaultFont
        AddHandler listView.DoubleClick, AddressOf ListViewDoubleClick
        AddHandler listView.FormatItem, AddressOf ListViewFormatItem
        ' The collapse and expand handlers rebuild the text of the item involved, because the
        ' expand hint depends on IsExpanded.
        AddHandler listView.ItemCollapse, AddressOf ListViewItemCollapse
        AddHandler listView.ItemExpand, AddressOf ListViewItemExpand
        listView.EndUpdate()

        ' Add sample options control
        Dim optionsControl As New ItemFormatOptionsControl()
        ' The options control raises this whenever its check box changes. The handler then
        ' re-renders every label.
        AddHandler optionsControl.EnableFormattingChanged, AddressOf OptionsControlEnableFormattingChanged

        SetControls(listView, Nothing, optionsControl)
    End Sub

    '
    ' Methods
    '

    Private Shared Function CreateItem(name As String, quantity As Integer) As BetterListViewItem
        ' The first string is the item label and the second becomes sub-item 1, the quantity
        ' column that FormatItem rewrites.
        Dim item As New BetterListViewItem(New String() {name, quantity.ToString()})
        item.SubItems(1).AlignHorizontal = TextAlignmentHorizontal.Center
        item.SubItems(1).Key = quantity ' quantity is also stored as the sub-item's key so that we can use this to add it up
        Return item
    End Function

    Private Sub OptionsControlEnableFormattingChanged(sender As Object, e As EventArgs)
        ' DirectCast throws if Component does not hold a BetterListView.
        Dim listView As BetterListView = DirectCast(Component, BetterListView)
        listView.BeginUpdate()
        ' Each item's display text is rebuilt so it reflects the new EnableFormatting value.
        For Each item As BetterListViewItem In listView
            item.RefreshDisplayText()
        Next item
        listView.EndUpdate()
    End Sub

    Private Sub ListViewDoubleClick(sender As Object, e As EventArgs)
        Dim listView As BetterListView = DirectCast(sender, BetterListView)
        Dim hitTestInfo As BetterListViewHitTestInfo = listView.HitTest()
        ' Checked for Nothing so that a double-click where ItemSelection is empty does nothing.
        If hitTestInfo.ItemSelection IsNot Nothing Then
            hitTestInfo.ItemSelection.IsExpanded = Not hitTestInfo.ItemSelection.IsExpanded
        End If
    End Sub

    Private Sub ListViewFormatItem(sender As Object, eventArgs As BetterListViewFormatItemEventArgs)
        ' Don't format anything if formatting is disabled
        If OptionsControl IsNot Nothing AndAlso Not DirectCast(OptionsControl, ItemFormatOptionsControl).EnableFormatting Then
            Return
        End If

        ' Format the sub-item to show some extra info
        Select Case eventArgs.SubItemIndex
            ' Add "double-click to expand" to the item that can be expanded 
            Case 0
                ' Only collapsed items that have children get the hint, for example "Acme Tennis
                ' Racquet (double-click to expand)". Parts have no children, so they never get it.
                If Not eventArgs.Item.IsExpanded AndAlso eventArgs.Item.ChildItems.Count > 0 Then
                    eventArgs.NewText = String.Format("{0} (double-click to expand)", eventArgs.CurrentText)
                End If

                ' Use the hidden key values to count some pieces on children items and add the word "pcs" to the quantity
            Case 1
                Dim count As Integer = 0
                ' A product's count is the sum of its children's keys, for example 1 + 6 = 7 for
                ' the racquet. A product with no children shows "0 pcs". A part shows its own key,
                ' for example "6 pcs" for the tennis balls. CInt relies on each Key holding an
                ' integer, which CreateItem sets.
                If eventArgs.Item.Level = 0 Then
                    For Each childItem As BetterListViewItem In eventArgs.Item.ChildItems
                        count += CInt(childItem.SubItems(1).Key)
                    Next childItem
                Else
                    count = CInt(eventArgs.Item.SubItems(1).Key)
                End If

                eventArgs.NewText = String.Format("{0} pcs", count)
        End Select
    End Sub

    Private Sub ListViewItemCollapse(sender As Object, eventArgs As BetterListViewItemCollapseEventArgs)
        ' Re-runs formatting for this item so the expand hint reappears once it is collapsed.
        eventArgs.Item.RefreshDisplayText()
    End Sub

    Private Sub ListViewItemExpand(sender As Object, eventArgs As BetterListViewItemExpandEventArgs)
        eventArgs.Item.RefreshDisplayText()
    End Sub

End Class

End Namespace
