// Stand-in for the BetterListView library: the enumerations that the samples name.
// Only the values the samples use exist. Where a property needs a "nothing set" state that no
// sample names, that state is the unnamed value 0 (said at the enum).
using System;

namespace ComponentOwl.BetterListView {

    // Filled into combo boxes by name and cast back from the index: 0-based, contiguous.
    public enum BetterListViewView {
        Details = 0,
        SmallIcon = 1,
        LargeIcon = 2,
        List = 3,
        Tiles = 4,
        Thumbnails = 5
    }

    public enum TextAlignmentHorizontal {
        Left = 0,
        Near = Left,
        Center = 1,
        Centered = Center,
        Right = 2,
        Far = Right
    }

    public enum TextAlignmentVertical {
        Top = 0,
        Middle = 1,
        Bottom = 2
    }

    // Values fixed by the callers: Left = 0, Right = 6.
    public enum BetterListViewImageAlignmentHorizontal {
        Left = 0,
        Right = 6
    }

    // Below = 1 is fixed by the callers; 0 (unnamed) is the default: image beside the text.
    public enum BetterListViewImageAlignmentVertical {
        Below = 1
    }

    // Index-cast in the samples: 0-based, contiguous; same order and values as StringTrimming.
    public enum TextTrimming {
        None = 0,
        TrimCharacter = 1,
        TrimWord = 2,
        EllipsisCharacter = 3,
        EllipsisWord = 4,
        EllipsisPath = 5
    }

    // Layout = wrap as the layout of the view does.
    public enum BetterListViewTextWrapping {
        Layout = 0,
        None = 1,
        Space = 2,
        WordBreak = 3
    }

    // Index-cast without CornersMask, which sorts after the others.
    public enum ImageBorderType {
        None = 0,
        GlowShadow = 1,
        CornersMask = 0xFF00
    }

    // Hide = no check boxes; Enabled shows two-state check boxes like TwoState.
    public enum BetterListViewCheckBoxes {
        Hide = 0,
        TwoState = 1,
        ThreeState = 2,
        TreeView = 3,
        Enabled = 4
    }

    // Default = as the list's CheckBoxes says; Hide = no check box and no space for it;
    // None = no check box, its space kept.
    public enum BetterListViewCheckBoxAppearance {
        Default = 0,
        Hide = 1,
        None = 2,
        CheckBox = 3,
        RadioButton = 4
    }

    [Flags]
    public enum BetterListViewColumnHeaderStyle {
        Nonclickable = 0,
        Unclickable = Nonclickable,
        Clickable = 0x01,
        Sortable = Clickable,
        Changeable = 0x02,
        Hoverable = 0x04,
        Menu = 0x08,
        MultiLine = 0x10,
        Nominal = 0x20
    }

    // Auto: headers shown in every view when there are columns; ShowDetails: in Details view only, always.
    public enum BetterListViewColumnHeaderDisplayMode {
        Auto = 0,
        Automatic = Auto,
        ShowDetails = 1
    }

    public enum BetterListViewColumnHeaderAutoResizeStyle {
        ColumnContent = 0
    }

    // Index-cast in the samples: 0-based, contiguous.
    public enum BetterListViewColumnReorderMode {
        Disabled = 0,
        Enabled = 1,
        Manual = 2,
        Visual = 3
    }

    // ItemComparer: text, through the list's ItemComparer; KeyComparer/Generic: SubItem.Key.
    public enum BetterListViewSortMethod {
        ItemComparer = 0,
        KeyComparer = 1,
        Generic = KeyComparer
    }

    public enum BetterListViewSortedColumnsRowsHighlight {
        Default = 0
    }

    public enum BetterListViewHideSelectionMode {
        WhenFocusLost = 0,
        Keep = 1,
        KeepSelection = Keep,
        Focus = 2
    }

    // 0 (unnamed): the selection was changed in code.
    public enum BetterListViewSelectionChangeMode {
        KeyBoard = 1,
        MouseCheckBox = 2,
        MouseMove = 3,
        MouseUp = 4
    }

    // 0 (unnamed): no item reordering.
    public enum BetterListViewItemReorderMode {
        Enabled = 1,
        BetweenItems = 2,
        InGroupsOnly = 3,
        AcrossSubItems = 4
    }

    [Flags]
    public enum BetterListViewItemReorderOptions {
        None = 0,
        AllowAddChild = 0x01,
        AutoCollapse = 0x02,
        DragBetweenItems = 0x04,
        KeepItemGroups = 0x08,
        KeepItemHierarchy = 0x10,
        KeepSourceItemSelected = 0x20,
        MoveOnlyWithSameParent = 0x40
    }

    public enum BetterListViewDragDropDisplay {
        InsertionMark = 0
    }

    public enum BetterListViewDropPart {
        BeforeItem = 0,
        Before = BeforeItem,
        Item = 1,
        AfterItem = 2
    }

    // The item parts of a hit have no name in the samples; they use bits from 0x100 up.
    [Flags]
    public enum BetterListViewHitTestLocations {
        Nowhere = 0,
        Group = 0x01,
        GroupExpandButton = 0x02
    }

    // The one item state that the samples name.
    [Flags]
    public enum BetterListViewStates {
        Hot = 0x01
    }

    [Flags]
    public enum BetterListViewLabelEditActivation {
        None = 0,
        ClickThrough = 0x01,
        DoubleClick = 0x02,
        Immediate = 0x04,
        Keyboard = 0x08,
        SecondClick = 0x10,
        SingleClick = 0x20
    }

    // 0 (unnamed): no label editing. Text/EditControlAllItems: a text box (or the requested
    // editor); CustomControl/EditControlAllSubItems and the others: the editor that
    // RequestEmbeddedControl returns (none = not editable).
    public enum BetterListViewLabelEditMode {
        Text = 1,
        EditControlAllItems = Text,
        CustomControl = 2,
        EditControlAllSubItems = CustomControl,
        AfterFocus = 3,
        LoseFocusOrEscape = 4
    }

    [Flags]
    public enum BetterListViewGroupHeaderBehavior {
        None = 0,
        DisplayHighlight = 0x01,
        KeyboardFocusable = 0x02,
        KeyboardSelectableFocusable = 0x04 | KeyboardFocusable,
        MouseFocusable = 0x08,
        MouseSelectable = 0x10
    }

    public enum BetterListViewContextMenuPlacement {
        Default = 0,
        Mouse = 1,
        TopLeft = 2,
        WindowsExplorer = 3
    }

    // Center/SubItem: the whole cell.
    public enum BetterListViewToolTipLocation {
        Center = 0,
        SubItem = Center,
        Text = 1,
        Image = 2,
        Border = 3,
        CheckBox = 4,
        ExpandButton = 5,
        SortGlyph = 6,
        Custom = 7
    }

    public enum BetterListViewGridLines {
        None = 0,
        Grid = 1
    }
}
