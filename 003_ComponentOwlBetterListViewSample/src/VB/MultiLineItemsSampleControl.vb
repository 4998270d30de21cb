' Builds a sample list view in Details view that shows multi-line text in column headers, items,
' sub-items and group headers. The constructor creates four groups, loads two embedded icons, sets
' up three multi-line columns and passes the finished list view to SetControls. The icons and the
' last group are kept in fields because the focus-change handler needs them later. When focus
' moves within that group, the newly focused item gets the large icon and three text lines, and
' the previously focused item goes back to the small icon and one line.
Imports ComponentOwl.BetterListView
Imports ComponentOwl.Samples
Imports System.ComponentModel
Imports System.Drawing
Imports System.Reflection

Namespace ComponentOwl.BetterListView.Samples.VB

    <SampleControl("Multi-Line Items", "Main features", "Setting up multi-line text in columns, items, sub-items and groups.", SampleOptions.Default)>
    <ToolboxItem(False)>
    Friend NotInheritable Class MultiLineItemsSampleControl
        Inherits SampleControl

        Private Const PathIconSmall As String = "ComponentOwl.BetterListView.Samples.VB.icon-small.png"
        Private Const PathIconLarge As String = "ComponentOwl.BetterListView.Samples.VB.icon-large.png"
        ''' <summary>
        ''' Line cap for the poem item and the three detail sub-items. The poem has eleven lines,
        ''' counting the blank one, so a cap of 20 shows all of it.
        ''' </summary>
        Private Const MaximumTextLines As Integer = 20

        ''' <summary>
        ''' Kept after construction because the focus handler compares each item's group with this
        ''' one by reference and switches items between these two images.
        ''' </summary>
        Private ReadOnly groupDynamic As BetterListViewGroup
        Private ReadOnly iconSmall As Image
        Private ReadOnly iconLarge As Image

        Public Sub New()
            MyBase.New(640, 640, False)

            ' ========================================================================
            ' Groups

            Dim groupMultiline As New BetterListViewGroup("Text with custom newlines")
            ' Lines break only at the explicit Environment.NewLine separators, so the centered
            ' italic item breaks exactly where the text does.
            groupMultiline.Items.AddRange( _
                {New BetterListViewItem( _
                    "Some say the world will end in fire," + Environment.NewLine +
                    "Some say in ice." + Environment.NewLine +
                    "From what I've tasted of desire" + Environment.NewLine +
                    "I hold with those who favor fire." + Environment.NewLine +
                    "But if it had to perish twice," + Environment.NewLine +
                    "I think I know enough of hate" + Environment.NewLine +
                    "To say that for destruction ice" + Environment.NewLine +
                    "Is also great" + Environment.NewLine +
                    "And would suffice." + Environment.NewLine +
                    Environment.NewLine +
                    "-- Robert Frost") With {.AlignHorizontal = TextAlignmentHorizontal.Center,
                                             .Font = New Font(DefaultFont.FontFamily.Name, DefaultFont.Size, FontStyle.Italic),
                                             .MaximumTextLines = MaximumTextLines}})

            Dim groupMultilineDetails As New BetterListViewGroup("Text wrapping methods")
            groupMultilineDetails.Items.AddRange( _
                {New BetterListViewItem( _
                     "This sub-item has maximum number of text lines limited only by the layout." +
                     Environment.NewLine +
                     "Second line of a sample text.",
                    "This sub-item has no wrapping turned on." +
                    Environment.NewLine +
                    "Each line is thus trimmed separately.",
                    "This sub-item has text wrapping allowed only up to available space (TextWrapping.Space).")})
            ' SubItems(0) to (2) are the three strings given to the item, one per column. Each
            ' gets the same top alignment and line cap but a different wrapping mode, so Layout,
            ' None and Space wrapping appear side by side.
            groupMultilineDetails.Items(0).SubItems(0).AlignVertical = TextAlignmentVertical.Top
            groupMultilineDetails.Items(0).SubItems(0).TextWrapping = BetterListViewTextWrapping.Layout
            groupMultilineDetails.Items(0).SubItems(0).MaximumTextLines = MaximumTextLines
            groupMultilineDetails.Items(0).SubItems(1).AlignVertical = TextAlignmentVertical.Top
            groupMultilineDetails.Items(0).SubItems(1).TextWrapping = BetterListViewTextWrapping.None
            groupMultilineDetails.Items(0).SubItems(1).MaximumTextLines = MaximumTextLines
            groupMultilineDetails.Items(0).SubItems(2).AlignVertical = TextAlignmentVertical.Top
            groupMultilineDetails.Items(0).SubItems(2).TextWrapping = BetterListViewTextWrapping.Space
            groupMultilineDetails.Items(0).SubItems(2).MaximumTextLines = MaximumTextLines

            ' This group gets no items. It still appears because ShowEmptyGroups is set below,
            ' which is what lets its two-line header be seen.
            Dim groupMultilineGroup As New BetterListViewGroup(
                "First line of a multiline group." +
                Environment.NewLine +
                "Second line of a multiline group.")

            groupDynamic = New BetterListViewGroup("Group showing focused item more detailed")

            ' Manifest resource names must match the embedded resource names exactly. Each image
            ' is loaded once and reused for every swap in the focus handler.
            Dim currentAssembly As Assembly = Assembly.GetExecutingAssembly()
            iconSmall = Image.FromStream(currentAssembly.GetManifestResourceStream(PathIconSmall))
            iconLarge = Image.FromStream(currentAssembly.GetManifestResourceStream(PathIconLarge))
            ' Each item holds three lines of text but starts capped at one line with the small
            ' icon, so only the name shows until the item gets focus.
            groupDynamic.Items.AddRange( _
                {New BetterListViewItem() With {.Image = iconSmall,
                                                .MaximumTextLines = 1,
                                                .Text = "Jeffrey Gecko" + Environment.NewLine +
                                                        "Sales Manager" + Environment.NewLine +
                                                        "Dallas"},
                 New BetterListViewItem() With {.Image = iconSmall,
                                                .MaximumTextLines = 1,
                                                .Text = "Alexander Mirabel" + Environment.NewLine +
                                                        "Cook" + Environment.NewLine +
                                                        "Ontario"},
                 New BetterListViewItem() With {.Image = iconSmall,
                                                .MaximumTextLines = 1,
                                                .Text = "Lucy Bacon" + Environment.NewLine +
                                                        "Dancer" + Environment.NewLine +
                                                        "Las Vegas"}
                })


            ' ========================================================================
            ' Main BetterListView

            Dim listView As New BetterListView()
            With listView
                ' BeginUpdate and EndUpdate wrap all the setup so the list view lays itself out
                ' once at the end rather than after every change.
                .BeginUpdate()

                ' Columns
                .Columns.AddRange( _
                    {New BetterListViewColumnHeader(
                        "Column header text can be wrapped in several lines.", 224) With {
                            .Style = BetterListViewColumnHeaderStyle.MultiLine,
                            .TextTrimming = TextTrimming.EllipsisWord},
                     New BetterListViewColumnHeader(String.Empty, 224) With {
                            .Style = BetterListViewColumnHeaderStyle.MultiLine},
                     New BetterListViewColumnHeader(String.Empty, 128) With {
                            .Style = BetterListViewColumnHeaderStyle.MultiLine}})

                ' Groups
                .Groups.AddRange( _
                    {groupMultiline,
                     groupMultilineDetails,
                     groupMultilineGroup,
                     groupDynamic})

                ' Options
                .FullRowSelect = True
                .LayoutItemsDetailsColumns.ImageSize = New BetterListViewImageSize(0, 24)
                ' This is needed for the multi-line group that has no items; without it, that
                ' group would not be shown.
                .ShowEmptyGroups = True
                .ShowGroupExpandButtons = False
                .ShowGroups = True
                .View = BetterListViewView.Details

                ' Events
                AddHandler .FocusedItemChanged, AddressOf ListViewFocusedItemChanged

                .EndUpdate()
            End With

            SetControls(listView, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Runs on every focus change. The old item is reset before the new one is enlarged, so if
        ''' both refer to the same item, the enlarged state wins. Either argument can be Nothing
        ''' when focus comes from or goes to no item. Items in other groups are ignored because the
        ''' group test uses reference identity. Example: moving focus from Jeffrey Gecko to Lucy
        ''' Bacon shrinks Jeffrey to one line with the small icon and shows Lucy's three lines with
        ''' the large icon.
        ''' </summary>
        Private Sub ListViewFocusedItemChanged(sender As Object, eventArgs As BetterListViewFocusedItemChangedEventArgs)
            Dim listView As BetterListView = DirectCast(sender, BetterListView)
            ' Both property changes are batched so the list view redoes its layout only once per
            ' focus change.
            listView.BeginUpdate()
            If eventArgs.FocusedItemOld IsNot Nothing AndAlso
               Object.ReferenceEquals(eventArgs.FocusedItemOld.Group, groupDynamic) Then
                eventArgs.FocusedItemOld.Image = iconSmall
                eventArgs.FocusedItemOld.MaximumTextLines = 1
            End If
            If eventArgs.FocusedItemNew IsNot Nothing AndAlso
               Object.ReferenceEquals(eventArgs.FocusedItemNew.Group, groupDynamic) Then
                eventArgs.FocusedItemNew.Image = iconLarge
                eventArgs.FocusedItemNew.MaximumTextLines = 3
            End If
            listView.EndUpdate()
        End Sub
    End Class
End Namespace
