' Builds a sample list of four product items, each with two italic child rows showing a generated
' ID and availability, so that a parent and its children appear as one combined entry. The
' constructor loads four embedded icons and fills the list between BeginUpdate and EndUpdate. It
' then passes the list and an options panel to the base class through SetControls. A double-click
' handler toggles the expansion of whichever item the hit test reports.
Imports System.Drawing
Imports ComponentOwl.BetterListView
Imports ComponentOwl.Samples

Namespace ComponentOwl.BetterListView.Samples.VB

    <SampleControl("Combined Items", "Main features", "How to combine parent and child items to behave like a single item.", SampleOptions.UseLargeSize Or SampleOptions.SkipControlsTree)> _
    <System.ComponentModel.ToolboxItem(False)> _
    Friend NotInheritable Class CombinedItemsSampleControl
        Inherits SampleControl

        Private Const PathIconItem1 As String = "ComponentOwl.BetterListView.Samples.VB.icon-item1.png"

        Private Const PathIconItem2 As String = "ComponentOwl.BetterListView.Samples.VB.icon-item2.png"

        Private Const PathIconItem3 As String = "ComponentOwl.BetterListView.Samples.VB.icon-item3.png"

        Private Const PathIconItem4 As String = "ComponentOwl.BetterListView.Samples.VB.icon-item4.png"

        Public Sub New()
            MyBase.New(512, 256, False)

            ' A fixed seed makes Random return the same sequence on every run, so the generated
            ' IDs and day counts stay identical between launches.
            Dim random As New Random(10)

            ' Each icon is read from an embedded resource of this assembly by its full manifest
            ' name. If a name does not match, GetManifestResourceStream returns Nothing and the
            ' image cannot be loaded.
            Dim assembly = Reflection.Assembly.GetExecutingAssembly()
            Dim icon1 = Image.FromStream(assembly.GetManifestResourceStream(PathIconItem1))
            Dim icon2 = Image.FromStream(assembly.GetManifestResourceStream(PathIconItem2))
            Dim icon3 = Image.FromStream(assembly.GetManifestResourceStream(PathIconItem3))
            Dim icon4 = Image.FromStream(assembly.GetManifestResourceStream(PathIconItem4))
            Dim listView = New BetterListView()
            listView.BeginUpdate()

            Dim fontBold = WinFormsUtils.CreateFont(10, FontStyle.Bold)
            Dim fontItalic = WinFormsUtils.CreateFont(10, FontStyle.Italic)

            Dim listItem As BetterListViewItem

            ' Only the second item starts expanded, and it is the item selected below. All four
            ' set AllowSelectChildItems to False, so their child rows are not selectable apart
            ' from the parent.
            listView.Items.AddRange( _
                New BetterListViewItem() { _
                    New BetterListViewItem("White Shirt with Red Tie") With {.AllowSelectChildItems = False, .Font = fontBold, .Image = icon1, .IsExpanded = False}, _
                    New BetterListViewItem("Water Resistant Watch") With {.AllowSelectChildItems = False, .Font = fontBold, .Image = icon2, .IsExpanded = True}, _
                    New BetterListViewItem("Black Shoes") With {.AllowSelectChildItems = False, .Font = fontBold, .Image = icon3, .IsExpanded = False}, _
                    New BetterListViewItem("Red Umbrella") With {.AllowSelectChildItems = False, .Font = fontBold, .Image = icon4, .IsExpanded = False} _
                    })

            ' Every top-level item gets the same two children. Next(1000000, 10000000) yields a
            ' seven-digit ID because the upper bound is exclusive, and Next(2, 10) yields 2 to 9
            ' days.
            For Each listItem In listView.Items
                listItem.ChildItems.AddRange( _
                    New BetterListViewItem() { _
                        New BetterListViewItem() With {.Font = fontItalic, .Text = String.Format("ID: {0}", random.Next(1000000, 10000000))}, _
                        New BetterListViewItem() With {.Font = fontItalic, .Text = String.Format("Availability: {0} days", random.Next(2, 10))} _
                        })
            Next

            ' Index 1 is the watch, the one item created expanded.
            listView.SelectedItems.Add(listView.Items(1))

            listView.AutoSizeItemsInDetailsView = True
            listView.HideSelectionMode = BetterListViewHideSelectionMode.KeepSelection

            listView.EndUpdate()

            AddHandler listView.DoubleClick, AddressOf Me.BetterListViewDoubleClick

            ' The options panel receives the same list instance that it adjusts.
            MyBase.SetControls(listView, Nothing, New CombinedItemsOptionsControl(listView))
        End Sub

        Private Sub BetterListViewDoubleClick(sender As Object, eventArgs As EventArgs)
            Const processChildNodes As Boolean = True

            Dim hitTest = DirectCast(sender, BetterListView).HitTest()
            If hitTest.ItemSelection IsNot Nothing Then
                ' Xor with True flips the flag, for example False becomes True, so successive
                ' double-clicks alternately expand and collapse the hit item; when the hit test
                ' finds no item, nothing changes.
                hitTest.ItemSelection.IsExpanded = hitTest.ItemSelection.IsExpanded Xor processChildNodes
            End If
        End Sub

    End Class

End Namespace
