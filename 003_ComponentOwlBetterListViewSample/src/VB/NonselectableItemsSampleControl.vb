' Builds a sample list view in which some items, including nested child items, cannot be selected,
' and shows them in three ways: gray text, drawn separators and normal appearance. The constructor
' loads one embedded icon, fills a two-level item hierarchy, turns off wrapping for each
' enumerated item and subscribes a draw handler. Items with a Tag set have no text to show, and
' the draw handler recognizes them by that Tag and paints a gradient bar across them.
Imports ComponentOwl.BetterListView
Imports ComponentOwl.Samples
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Reflection

Namespace ComponentOwl.BetterListView.Samples.VB

    <SampleControl("Non-selectable Items", "Main features", "How to make individual items non-selectable.", SampleOptions.Default)>
    <ToolboxItem(False)>
    Friend NotInheritable Class NonselectableItemsSampleControl
        Inherits SampleControl

        Private Const PathIconInformation As String = "ComponentOwl.BetterListView.Samples.VB.icon-information.png"

        Public Sub New()
            Dim iconInformation As Image = Image.FromStream(
                Assembly.GetExecutingAssembly().GetManifestResourceStream(PathIconInformation))

            Dim listView As New BetterListView()
            listView.BeginUpdate()

            ' Items
            listView.Items.AddRange(
                {New BetterListViewItem(
                    "Here the non-selectable items are" + Environment.NewLine +
                    Environment.NewLine +
                    "- displayed in gray" + Environment.NewLine +
                    "- displayed as separators") With {
                     .Font = WinFormsUtils.CreateFont(FontStyle.Italic),
                     .Selectable = False},
                 New BetterListViewItem() With {
                     .Selectable = False,
                     .Tag = True},
                 New BetterListViewItem("From Denver (DEN) to San Jose (SJC)"),
                 New BetterListViewItem("From Brussels (BRU) to  London (LON)"),
                 New BetterListViewItem("") With {
                     .Selectable = False,
                     .Tag = True},
                 New BetterListViewItem("Non-selectable item can have normal appearance.") With {
                     .Selectable = False}
                 })

            ' Nested items
            listView.Items(2).ChildItems.AddRange(
                    {New BetterListViewItem(
                        "Czech Airlines #760 (Canceled)") With {
                            .ForeColor = SystemColors.GrayText,
                            .Selectable = False},
                     New BetterListViewItem("Air France #1983") With {
                            .IsExpanded = False}
                     })

            ' Items(2).ChildItems(1) is the Air France item, which starts collapsed, so this note
            ' stays hidden until it is expanded.
            listView.Items(2).ChildItems(1).ChildItems.Add(
                     New BetterListViewItem("Marketed as Czech Airlines #4766") With {
                            .ForeColor = SystemColors.GrayText,
                            .Image = iconInformation,
                            .Selectable = False})

            listView.Items(3).ChildItems.AddRange(
                    {New BetterListViewItem(
                        "CityJet (Canceled)") With {
                            .ForeColor = SystemColors.GrayText,
                            .Selectable = False},
                     New BetterListViewItem("Scandinavian Airlines #505")
                     })

            listView.Items(3).ChildItems(0).ChildItems.Add(
                     New BetterListViewItem("Marketed as Air France #5236") With {
                            .ForeColor = SystemColors.GrayText,
                            .Image = iconInformation,
                            .Selectable = False})

            ' Options
            For Each item As BetterListViewItem In listView
                ' With wrapping off, text breaks only at explicit newlines, as in the first item,
                ' up to the 10-line limit set below.
                item.TextWrapping = BetterListViewTextWrapping.None
            Next
            listView.AutoSizeItemsInDetailsView = True
            listView.Font = WinFormsUtils.CreateFont()
            listView.LayoutItemsDetails.MaximumTextLines = 10

            ' Events
            AddHandler listView.DrawItem, AddressOf BetterListViewDrawItem

            listView.EndUpdate()

            SetControls(listView, Nothing, Nothing)
        End Sub

        Private Sub BetterListViewDrawItem(sender As Object, eventArgs As BetterListViewDrawItemEventArgs)
            ' Any Tag that is not Nothing marks a separator, not only True. Items without a Tag
            ' are not touched here.
            If eventArgs.Item.Tag IsNot Nothing Then
                ' The bar spans the outer width minus a 16-pixel margin on each side. If fewer
                ' than 2 pixels would remain, nothing is drawn; for example, a width of 30 gives
                ' 30 - 32 = -2.
                If eventArgs.ItemBounds.BoundsOuter.Width - 4 * 8 < 2 Then
                    Return
                End If
                ' Shift binds more loosely than subtraction, so the offset is (Height - 2) >> 1,
                ' which centers the bar. Example: bounds of 100 by 20 at (0, 0) give a bar at (16,
                ' 9) that is 68 by 2.
                Dim separatorBounds As Rectangle = New Rectangle(
                    eventArgs.ItemBounds.BoundsOuter.Left + 2 * 8,
                    eventArgs.ItemBounds.BoundsOuter.Top + (eventArgs.ItemBounds.BoundsOuter.Height - 2 >> 1),
                    eventArgs.ItemBounds.BoundsOuter.Width - 4 * 8, 2)
                ' The gradient runs left to right from the highlight color to the window color, so
                ' the bar fades toward its right end.
                Dim separatorBrush As Brush = New LinearGradientBrush(
                    separatorBounds, SystemColors.Highlight, SystemColors.Window, LinearGradientMode.Horizontal)
                eventArgs.Graphics.FillRectangle(separatorBrush, separatorBounds)
                separatorBrush.Dispose()
            End If
        End Sub
    End Class
End Namespace
