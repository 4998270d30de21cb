' Builds a details-view list whose rows show, side by side, how trimming, wrapping and
' hotkey-prefix settings change the rendering of one shared text per group. The constructor fills
' columns, groups, items and tooltips inside a BeginUpdate/EndUpdate pair. Each group's item order
' fixes the indexes used to set each sample subitem's mode, so the label in the first column names
' the setting applied in the second. Odd-indexed items are then tinted, and list-wide tooltip and
' layout options are set before the update ends.
Namespace ComponentOwl.BetterListView.Samples.VB
<System.ComponentModel.ToolboxItem(False)> _
Friend NotInheritable Partial Class TextSampleContentControl
	Inherits UserControl
	''' <summary>
	''' The five trimming rows share this sentence, so the only difference between them is their
	''' TextTrimming value.
	''' </summary>
	Private Shared ReadOnly SubItemTextTrimming As String = "Mysterious elephant went to the market saying: ""I'm hungry. Give me some bread."""
	''' <summary>
	''' A path-shaped string, so the EllipsisPath row has directory separators and a file name to
	''' work on.
	''' </summary>
	Private Shared ReadOnly SubItemTextPathTrimming As String = "h:\Documents\Manuals\Some Guidebook\guide.pdf"
	''' <summary>
	''' The embedded newline gives an explicit line break, which the Layout wrapping row keeps, as
	''' its tooltip states.
	''' </summary>
	Private Shared ReadOnly SubItemTextWrapping As String = String.Format("First line of the multi-line item.{0}Second line of the multi-line item.", Environment.NewLine)
	''' <summary>
	''' Every item tooltip starts with this prefix, and its trailing newline puts the explanation on
	''' the next line.
	''' </summary>
	Private Shared ReadOnly ItemToolTipText As String = "See the example in second column:" & Environment.NewLine

    ''' <summary>
    ''' Exposes the designer-created list so a hosting control can reach it.
    ''' </summary>
    Public ReadOnly Property ListViewComponent As BetterListView
        Get
            Return Me.listView
        End Get
    End Property

    Public Sub New()
        ' Required for Windows Form Designer support
        MyBase.New()

        InitializeComponent()
        ' Batches all the changes below until the matching EndUpdate at the end of the
        ' constructor.
        listView.BeginUpdate()

        ' Columns.
        listView.Columns.AddRange(New BetterListViewColumnHeader() {New BetterListViewColumnHeader() With {.Text = "", .Style = BetterListViewColumnHeaderStyle.Clickable, .Width = 280}, New BetterListViewColumnHeader() With {.Text = "Sample Text", .Style = BetterListViewColumnHeaderStyle.Clickable, .Width = 128}, New BetterListViewColumnHeader() With {.Text = "Text broken in multiple lines", .Style = BetterListViewColumnHeaderStyle.Clickable, .TextTrimming = TextTrimming.EllipsisWord, .Width = 96}})

        ' Groups and items: Text trimming.
        Dim groupTextTrimming = New BetterListViewGroup("Text trimming methods")
        ' The order of these six items sets the indexes 0 to 5 used below, so each row's
        ' first-column label matches the TextTrimming given to its second subitem.
        groupTextTrimming.Items.AddRange(New BetterListViewItem() {New BetterListViewItem(New String() {"None", SubItemTextTrimming}), New BetterListViewItem(New String() {"TrimCharacter", SubItemTextTrimming}), New BetterListViewItem(New String() {"TrimWord", SubItemTextTrimming}), New BetterListViewItem(New String() {"EllipsisCharacter", SubItemTextTrimming}), New BetterListViewItem(New String() {"EllipsisWord", SubItemTextTrimming}), New BetterListViewItem(New String() {"EllipsisPath", SubItemTextPathTrimming})})
        ' SubItems(1) is the "Sample Text" column, where the trimming can be seen.
        groupTextTrimming.Items(0).SubItems(1).TextTrimming = TextTrimming.None
        groupTextTrimming.Items(1).SubItems(1).TextTrimming = TextTrimming.TrimCharacter
        groupTextTrimming.Items(2).SubItems(1).TextTrimming = TextTrimming.TrimWord
        groupTextTrimming.Items(3).SubItems(1).TextTrimming = TextTrimming.EllipsisCharacter
        groupTextTrimming.Items(4).SubItems(1).TextTrimming = TextTrimming.EllipsisWord
        groupTextTrimming.Items(5).SubItems(1).TextTrimming = TextTrimming.EllipsisPath
        ' Tooltips are attached at subitem location, and each is the shared prefix plus a
        ' description of that row's mode.
        groupTextTrimming.Items(0).ToolTips.Add(New BetterListViewToolTipInfo(BetterListViewToolTipLocation.SubItem, ItemToolTipText & "Text is not trimmed at all, only clipped by the bounding region."))
        groupTextTrimming.Items(1).ToolTips.Add(New BetterListViewToolTipInfo(BetterListViewToolTipLocation.SubItem, ItemToolTipText & "Text is trimmed to whole characters."))
        groupTextTrimming.Items(2).ToolTips.Add(New BetterListViewToolTipInfo(BetterListViewToolTipLocation.SubItem, ItemToolTipText & "Text is trimmed to whole words."))
        groupTextTrimming.Items(3).ToolTips.Add(New BetterListViewToolTipInfo(BetterListViewToolTipLocation.SubItem, ItemToolTipText & "Text is trimmed to whole characters." & Environment.NewLine & "An ellipsis is added at the end of the text."))
        groupTextTrimming.Items(4).ToolTips.Add(New BetterListViewToolTipInfo(BetterListViewToolTipLocation.SubItem, ItemToolTipText & "Text is trimmed to whole words." & Environment.NewLine & "An ellipsis is added at the end of the text."))
        groupTextTrimming.Items(5).ToolTips.Add(New BetterListViewToolTipInfo(BetterListViewToolTipLocation.SubItem, ItemToolTipText & "Text is trimmed with respect to a path representation." & Environment.NewLine & "The file name and beginning of the path is preserved." & Environment.NewLine & "An ellipsis is added in the middle of the text."))

        ' Groups and items: Text wrapping.
        Dim groupTextWrapping = New BetterListViewGroup("Text wrapping methods")
        groupTextWrapping.Items.AddRange(New BetterListViewItem() {New BetterListViewItem(New String() {"None", SubItemTextWrapping}), New BetterListViewItem(New String() {"Layout", SubItemTextWrapping})})
        ' Both wrapping rows get the same four-line limit, so TextWrapping is their only
        ' difference.
        groupTextWrapping.Items(0).SubItems(1).MaximumTextLines = 4
        groupTextWrapping.Items(0).SubItems(1).TextWrapping = BetterListViewTextWrapping.None
        groupTextWrapping.Items(1).SubItems(1).MaximumTextLines = 4
        groupTextWrapping.Items(1).SubItems(1).TextWrapping = BetterListViewTextWrapping.Layout
        groupTextWrapping.Items(0).ToolTips.Add(New BetterListViewToolTipInfo(BetterListViewToolTipLocation.SubItem, ItemToolTipText & "Text wraping is turned off." & Environment.NewLine & "Each line is trimmed separately, but never wrapped." & Environment.NewLine & "No new lines are created."))
        groupTextWrapping.Items(1).ToolTips.Add(New BetterListViewToolTipInfo(BetterListViewToolTipLocation.SubItem, ItemToolTipText & "Text wraping is turned on." & Environment.NewLine & "Each line can be wrapped to create new lines." & Environment.NewLine & "Custom newlines are preserved."))

        ' Groups and items: text handling modes.
        Dim groupHotkeyPrefix = New BetterListViewGroup("Hotkey prefix display")
        ' Both rows hold the same "&Text" string, so HotkeyPrefix alone decides how the ampersand
        ' is shown.
        groupHotkeyPrefix.Items.AddRange(New BetterListViewItem() {New BetterListViewItem(New String() {"HotkeyPrefix == false", "&" & "Text"}), New BetterListViewItem(New String() {"HotkeyPrefix == true", "&" & "Text"})})
        groupHotkeyPrefix.Items(0).SubItems(1).HotkeyPrefix = False
        groupHotkeyPrefix.Items(1).SubItems(1).HotkeyPrefix = True

        ' The groups are added only after they are filled, in the order in which they are shown.
        listView.Groups.AddRange(New BetterListViewGroup() {groupTextTrimming, groupTextWrapping, groupHotkeyPrefix})

        ' Alternate item background color.
        Dim backColor = Color.FromArgb(32, Color.DarkGray)

        ' Checks the low bit of Index, so items 1, 3 and 5 get the translucent tint (alpha 32 of
        ' 255) and items 0, 2 and 4 keep the default background.
        For Each item In listView.Items
            If (item.Index And 1) = 1 Then
                item.BackColor = backColor
            End If
        Next

        ' Column with long text allows breaking on four lines.
        listView.Columns(2).ToolTips.Add(New BetterListViewToolTipInfo(BetterListViewToolTipLocation.SubItem, "Text in this column is allowed to break on maximum of four lines."))

        listView.FullRowSelect = True
        ' Lets column header text take up to four lines, as the third column's tooltip says.
        listView.LayoutColumns.MaximumTextLines = 4
        listView.ShowGroupExpandButtons = False
        listView.ShowGroups = True
        listView.ShowToolTips = True
        ' Column and subitem tooltips each need their own switch in addition to ShowToolTips.
        listView.ShowToolTipsColumns = True
        listView.ShowToolTipsSubItems = True
        listView.View = BetterListViewView.Details

        listView.EndUpdate()
    End Sub
End Class
End Namespace
