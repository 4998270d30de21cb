// Stand-in for the BetterListView library: the elements of a list (items, sub-items, columns, groups).
// Style getters return the value in effect (own value, else the list's, else a default), so the
// painting code can read them as they are.
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView {

    public class BetterListViewItem {
        private static long sequenceCounter;

        private BetterListViewSubItemCollection subItems;
        private BetterListViewItemCollection childItems;

        // Owner state, kept by the collections.
        internal BetterListView listView;
        internal BetterListViewItem parentItem;
        internal BetterListViewItemCollection ownerCollection;
        internal int index = -1;
        internal long sequence;              // order of first insertion (Unsort)
        internal BetterListViewGroup groupListed; // the group whose Items list holds this item

        private BetterListViewGroup group;
        private bool selected;
        private bool isExpanded = true;
        private bool visible = true;
        private bool selectable = true;
        private bool isBold;
        private bool allowSelectChildItems = true;
        private bool allowShowExpandButton = true;
        private bool useItemStyleForSubItems = true;
        private CheckState checkState = CheckState.Unchecked;
        private BetterListViewCheckBoxAppearance checkBoxAppearance = BetterListViewCheckBoxAppearance.Default;
        private Color backColor = Color.Empty;
        private int customHeight;
        private int imageIndex = -1;
        private object tag;
        private Font boldFontBase;
        private Font boldFont;

        // No parameterless constructor: "new BetterListViewItem()" binds to the params overload.
        public BetterListViewItem(string text)
            : this(new[] { text }) {
        }

        public BetterListViewItem(params string[] items) {
            subItems = new BetterListViewSubItemCollection(this);
            childItems = new BetterListViewItemCollection(this);
            if (items == null || items.Length == 0) {
                subItems.Add(new BetterListViewSubItem());
            }
            else {
                foreach (string text in items) {
                    subItems.Add(new BetterListViewSubItem(text));
                }
            }
        }

        public BetterListViewItem(Image image, string text)
            : this(text) {
            SubItems[0].Image = image;
        }

        public BetterListView ListView {
            get { return listView; }
        }

        public BetterListViewItem ParentItem {
            get { return parentItem; }
        }

        public BetterListViewItemCollection ChildItems {
            get { return childItems; }
        }

        public BetterListViewSubItemCollection SubItems {
            get { return subItems; }
        }

        // Position in the collection that holds the item (list Items or the parent's ChildItems).
        public int Index {
            get { return index; }
        }

        public int Level {
            get { return parentItem == null ? 0 : parentItem.Level + 1; }
        }

        public BetterListViewAddress Address {
            get { return new BetterListViewAddress(this); }
        }

        public BetterListViewItemBounds Bounds {
            get { return listView == null ? null : listView.GetBounds(this); }
        }

        public BetterListViewGroup Group {
            get { return group; }
            set {
                if (ReferenceEquals(group, value)) {
                    return;
                }
                BetterListViewGroup oldGroup = group;
                group = value;
                if (oldGroup != null) {
                    oldGroup.Items.RemoveMember(this);
                }
                if (value != null) {
                    // Joining a group of a list places a free item in that list.
                    if (value.listView != null && listView == null && parentItem == null) {
                        value.listView.Items.Add(this);
                    }
                    else {
                        value.Items.AddMember(this);
                    }
                }
                Refresh();
            }
        }

        // Text, image, font, colour, alignment and text layout of the item are those of SubItems[0].
        public string Text {
            get { return subItems[0].Text; }
            set { subItems[0].Text = value; }
        }

        public Image Image {
            get { return subItems[0].Image; }
            set { subItems[0].Image = value; }
        }

        public int ImageIndex {
            get { return imageIndex; }
            set {
                imageIndex = value;
                Refresh();
            }
        }

        public Font Font {
            get { return subItems[0].Font; }
            set { subItems[0].Font = value; }
        }

        public Color ForeColor {
            get { return subItems[0].ForeColor; }
            set { subItems[0].ForeColor = value; }
        }

        // Color.Empty: no background of its own.
        public Color BackColor {
            get { return backColor; }
            set {
                backColor = value;
                Refresh();
            }
        }

        public bool IsBold {
            get { return isBold; }
            set {
                isBold = value;
                Refresh();
            }
        }

        public TextAlignmentHorizontal AlignHorizontal {
            get { return subItems[0].AlignHorizontal; }
            set { subItems[0].AlignHorizontal = value; }
        }

        public TextAlignmentVertical AlignVertical {
            get { return subItems[0].AlignVertical; }
            set { subItems[0].AlignVertical = value; }
        }

        public BetterListViewImageAlignmentHorizontal AlignHorizontalImage {
            get { return subItems[0].AlignHorizontalImage; }
            set { subItems[0].AlignHorizontalImage = value; }
        }

        public BetterListViewImageAlignmentVertical AlignVerticalImage {
            get { return subItems[0].AlignVerticalImage; }
            set { subItems[0].AlignVerticalImage = value; }
        }

        public int MaximumTextLines {
            get { return subItems[0].MaximumTextLines; }
            set { subItems[0].MaximumTextLines = value; }
        }

        public TextTrimming TextTrimming {
            get { return subItems[0].TextTrimming; }
            set { subItems[0].TextTrimming = value; }
        }

        public BetterListViewTextWrapping TextWrapping {
            get { return subItems[0].TextWrapping; }
            set { subItems[0].TextWrapping = value; }
        }

        public BetterListViewToolTipInfoCollection ToolTips {
            get { return subItems[0].ToolTips; }
        }

        public bool UseItemStyleForSubItems {
            get { return useItemStyleForSubItems; }
            set {
                useItemStyleForSubItems = value;
                Refresh();
            }
        }

        // 0: height from the layout.
        public int CustomHeight {
            get { return customHeight; }
            set {
                customHeight = value;
                Refresh();
            }
        }

        public BetterListViewCheckBoxAppearance CheckBoxAppearance {
            get { return checkBoxAppearance; }
            set {
                checkBoxAppearance = value;
                Refresh();
            }
        }

        public CheckState CheckState {
            get { return checkState; }
            set {
                if (checkState == value) {
                    return;
                }
                if (listView != null) {
                    listView.ChangeCheckState(new[] { this }, value);
                }
                else {
                    checkState = value;
                }
            }
        }

        public bool Checked {
            get { return checkState == CheckState.Checked; }
            set { CheckState = value ? CheckState.Checked : CheckState.Unchecked; }
        }

        public bool Selected {
            get { return selected; }
            set {
                if (selected == value || (value && !selectable)) {
                    return;
                }
                if (listView != null) {
                    listView.SetItemSelected(this, value, 0);
                }
                else {
                    selected = value;
                }
            }
        }

        // Unselectable items are neither selected nor focused.
        public bool Selectable {
            get { return selectable; }
            set {
                if (selectable == value) {
                    return;
                }
                selectable = value;
                if (!value && selected) {
                    Selected = false;
                }
                Refresh();
            }
        }

        // False: the item and its children behave as one combined item.
        public bool AllowSelectChildItems {
            get { return allowSelectChildItems; }
            set {
                allowSelectChildItems = value;
                Refresh();
            }
        }

        public bool AllowShowExpandButton {
            get { return allowShowExpandButton; }
            set {
                allowShowExpandButton = value;
                Refresh();
            }
        }

        // Changing it in a list raises ItemExpand / ItemCollapse.
        public bool IsExpanded {
            get { return isExpanded; }
            set {
                if (isExpanded == value) {
                    return;
                }
                isExpanded = value;
                Refresh();
                if (listView != null) {
                    listView.RaiseExpandCollapse(this, value);
                }
            }
        }

        // False hides the item (and its children) without removing it.
        public bool Visible {
            get { return visible; }
            set {
                if (visible == value) {
                    return;
                }
                visible = value;
                Refresh();
            }
        }

        public object Tag {
            get { return tag; }
            set { tag = value; }
        }

        internal bool Focused {
            get { return listView != null && ReferenceEquals(listView.FocusedItem, this); }
        }

        public void Invalidate() {
            Refresh();
        }

        // Drops the formatted texts, so FormatItem is raised again for them.
        public void RefreshDisplayText() {
            foreach (BetterListViewSubItem subItem in subItems) {
                subItem.displayText = null;
            }
            Refresh();
        }

        public IEnumerator<BetterListViewItem> GetEnumerator() {
            return childItems.GetEnumerator();
        }

        internal void Refresh() {
            if (listView != null) {
                listView.RefreshView();
            }
        }

        internal void SetSelectedCore(bool value) {
            selected = value;
        }

        internal void SetCheckStateCore(CheckState value) {
            checkState = value;
        }

        internal void AssignSequence() {
            if (sequence == 0) {
                sequence = ++sequenceCounter;
            }
        }

        // Sets the owning list of this item and all its descendants.
        internal void SetListView(BetterListView value) {
            listView = value;
            foreach (BetterListViewItem child in childItems.InnerList) {
                child.SetListView(value);
            }
        }

        internal Font GetBoldFont(Font font) {
            if (!ReferenceEquals(font, boldFontBase)) {
                boldFontBase = font;
                boldFont = new Font(font, font.Style | FontStyle.Bold);
            }
            return boldFont;
        }

        // A copy of the item, its sub-items and child items, in no list and no group.
        internal BetterListViewItem Clone() {
            BetterListViewItem clone = (BetterListViewItem)MemberwiseClone();
            clone.listView = null;
            clone.parentItem = null;
            clone.ownerCollection = null;
            clone.index = -1;
            clone.sequence = 0;
            clone.group = null;
            clone.groupListed = null;
            clone.selected = false;
            clone.boldFontBase = null;
            clone.boldFont = null;
            clone.subItems = new BetterListViewSubItemCollection(clone);
            foreach (BetterListViewSubItem subItem in subItems) {
                clone.subItems.Add(subItem.Clone());
            }
            clone.childItems = new BetterListViewItemCollection(clone);
            foreach (BetterListViewItem child in childItems.InnerList) {
                clone.childItems.Add(child.Clone());
            }
            return clone;
        }
    }

    public class BetterListViewSubItem {
        internal BetterListViewItem item;
        internal int index = -1;
        internal string displayText;   // text after FormatItem, null = not formatted yet

        private string text = string.Empty;
        private Image image;
        private Font font;
        private Color foreColor = Color.Empty;
        private object key;
        private object tag;
        private TextAlignmentHorizontal alignHorizontal = TextAlignmentHorizontal.Left;
        private TextAlignmentVertical alignVertical = TextAlignmentVertical.Middle;
        private BetterListViewImageAlignmentHorizontal alignHorizontalImage = BetterListViewImageAlignmentHorizontal.Left;
        private BetterListViewImageAlignmentVertical alignVerticalImage;
        private BetterListViewCheckBoxAppearance checkBoxAppearance = BetterListViewCheckBoxAppearance.Hide;
        private bool checkEnabled = true;
        private bool isChecked;
        private bool hotkeyPrefix;
        private int maximumTextLines;          // 0: from the layout
        private TextTrimming? textTrimming;    // null: from the layout
        private BetterListViewTextWrapping textWrapping = BetterListViewTextWrapping.Layout;
        private BetterListViewToolTipInfoCollection toolTips = new BetterListViewToolTipInfoCollection();

        public BetterListViewSubItem() {
        }

        public BetterListViewSubItem(string text) {
            this.text = text ?? string.Empty;
        }

        public BetterListViewItem Item {
            get { return item; }
        }

        // Column index of the sub-item within its item.
        public int Index {
            get { return index; }
        }

        internal BetterListView ListView {
            get { return item == null ? null : item.listView; }
        }

        public string Text {
            get { return text; }
            set {
                text = value ?? string.Empty;
                displayText = null;
                Refresh();
            }
        }

        // The sort/data key: exactly the object stored.
        public object Key {
            get { return key; }
            set {
                key = value;
                Refresh();
            }
        }

        public object Tag {
            get { return tag; }
            set { tag = value; }
        }

        public Image Image {
            get {
                if (image == null && index == 0 && item != null && item.ImageIndex >= 0 && item.listView != null) {
                    ImageList imageList = item.listView.ImageList;
                    if (imageList != null && item.ImageIndex < imageList.Images.Count) {
                        return imageList.Images[item.ImageIndex];
                    }
                }
                return image;
            }
            set {
                image = value;
                Refresh();
            }
        }

        public Font Font {
            get {
                if (item != null && index > 0 && item.UseItemStyleForSubItems) {
                    return item.Font;
                }
                Font result = font;
                if (result == null) {
                    BetterListView listView = ListView;
                    result = listView != null ? listView.FontItems : Control.DefaultFont;
                }
                if (item != null && index == 0 && item.IsBold && !result.Bold) {
                    result = item.GetBoldFont(result);
                }
                return result;
            }
            set {
                font = value;
                Refresh();
            }
        }

        public Color ForeColor {
            get {
                if (item != null && index > 0 && item.UseItemStyleForSubItems) {
                    return item.ForeColor;
                }
                if (!foreColor.IsEmpty) {
                    return foreColor;
                }
                BetterListView listView = ListView;
                return listView != null ? listView.ForeColor : SystemColors.WindowText;
            }
            set {
                foreColor = value;
                Refresh();
            }
        }

        public TextAlignmentHorizontal AlignHorizontal {
            get { return alignHorizontal; }
            set {
                alignHorizontal = value;
                Refresh();
            }
        }

        public TextAlignmentVertical AlignVertical {
            get { return alignVertical; }
            set {
                alignVertical = value;
                Refresh();
            }
        }

        public BetterListViewImageAlignmentHorizontal AlignHorizontalImage {
            get { return alignHorizontalImage; }
            set {
                alignHorizontalImage = value;
                Refresh();
            }
        }

        public BetterListViewImageAlignmentVertical AlignVerticalImage {
            get { return alignVerticalImage; }
            set {
                alignVerticalImage = value;
                Refresh();
            }
        }

        // Check box of a sub-item (index > 0); Hide by default.
        public BetterListViewCheckBoxAppearance CheckBoxAppearance {
            get { return checkBoxAppearance; }
            set {
                checkBoxAppearance = value;
                Refresh();
            }
        }

        public bool CheckEnabled {
            get { return checkEnabled; }
            set {
                checkEnabled = value;
                Refresh();
            }
        }

        public bool Checked {
            get { return isChecked; }
            set {
                isChecked = value;
                Refresh();
            }
        }

        // True: '&' marks a mnemonic; false: '&' is drawn as it is.
        public bool HotkeyPrefix {
            get { return hotkeyPrefix; }
            set {
                hotkeyPrefix = value;
                Refresh();
            }
        }

        // Own value, else the current layout's.
        public int MaximumTextLines {
            get {
                if (maximumTextLines > 0) {
                    return maximumTextLines;
                }
                BetterListView listView = ListView;
                return listView != null ? listView.LayoutItemsCurrent.MaximumTextLines : 1;
            }
            set {
                maximumTextLines = value;
                Refresh();
            }
        }

        // True when MaximumTextLines is the sub-item's own value.
        internal bool HasOwnMaximumTextLines {
            get { return maximumTextLines > 0; }
        }

        // Own value, else the current layout's default.
        public TextTrimming TextTrimming {
            get {
                if (textTrimming.HasValue) {
                    return textTrimming.Value;
                }
                BetterListView listView = ListView;
                return listView != null ? listView.LayoutItemsCurrent.DefaultTextTrimming : TextTrimming.EllipsisCharacter;
            }
            set {
                textTrimming = value;
                Refresh();
            }
        }

        public BetterListViewTextWrapping TextWrapping {
            get { return textWrapping; }
            set {
                textWrapping = value;
                Refresh();
            }
        }

        public BetterListViewToolTipInfoCollection ToolTips {
            get { return toolTips; }
        }

        // The text to show: Text as FormatItem changes it.
        internal string DisplayText {
            get {
                BetterListView listView = ListView;
                if (listView == null) {
                    return text;
                }
                if (displayText != null) {
                    return displayText;
                }
                string result;
                if (listView.FormatSubItemText(this, out result)) {
                    displayText = result;
                }
                return result;
            }
        }

        internal void Refresh() {
            BetterListView listView = ListView;
            if (listView != null) {
                listView.RefreshView();
            }
        }

        internal BetterListViewSubItem Clone() {
            BetterListViewSubItem clone = (BetterListViewSubItem)MemberwiseClone();
            clone.item = null;
            clone.index = -1;
            clone.displayText = null;
            clone.toolTips = new BetterListViewToolTipInfoCollection();
            foreach (BetterListViewToolTipInfo toolTip in toolTips) {
                clone.toolTips.Add(toolTip);
            }
            return clone;
        }
    }

    public class BetterListViewColumnHeader {
        internal BetterListView listView;

        private string text = string.Empty;
        private int width = 60;
        private int minimumWidth;
        private int maximumWidth = int.MaxValue;
        private bool allowResize = true;
        private bool visible = true;
        private Image image;
        private Font font;
        private string displayMember = string.Empty;
        private string valueMember = string.Empty;
        private TextAlignmentHorizontal alignHorizontal = TextAlignmentHorizontal.Left;
        private TextAlignmentVertical alignVertical = TextAlignmentVertical.Middle;
        private BetterListViewImageAlignmentHorizontal alignHorizontalImage = BetterListViewImageAlignmentHorizontal.Left;
        private BetterListViewSortMethod sortMethod = BetterListViewSortMethod.ItemComparer;
        private BetterListViewColumnHeaderStyle style = BetterListViewColumnHeaderStyle.Clickable;
        private TextTrimming textTrimming = TextTrimming.EllipsisCharacter;
        private readonly BetterListViewToolTipInfoCollection toolTips = new BetterListViewToolTipInfoCollection();

        public BetterListViewColumnHeader() {
        }

        public BetterListViewColumnHeader(string text, int width) {
            this.text = text ?? string.Empty;
            this.width = width;
        }

        public int Index {
            get { return listView == null ? -1 : listView.Columns.IndexOf(this); }
        }

        public string Text {
            get { return text; }
            set {
                text = value ?? string.Empty;
                Refresh();
            }
        }

        public int Width {
            get { return width; }
            set {
                width = value;
                Refresh();
            }
        }

        // 0: no lower limit.
        public int MinimumWidth {
            get { return minimumWidth; }
            set {
                minimumWidth = value;
                Refresh();
            }
        }

        // int.MaxValue: no upper limit.
        public int MaximumWidth {
            get { return maximumWidth; }
            set {
                maximumWidth = value;
                Refresh();
            }
        }

        public bool AllowResize {
            get { return allowResize; }
            set { allowResize = value; }
        }

        public bool Visible {
            get { return visible; }
        }

        public Image Image {
            get { return image; }
            set {
                image = value;
                Refresh();
            }
        }

        public Font Font {
            get {
                if (font != null) {
                    return font;
                }
                return listView != null ? listView.FontColumns : Control.DefaultFont;
            }
            set {
                font = value;
                Refresh();
            }
        }

        public TextAlignmentHorizontal AlignHorizontal {
            get { return alignHorizontal; }
            set {
                alignHorizontal = value;
                Refresh();
            }
        }

        public TextAlignmentVertical AlignVertical {
            get { return alignVertical; }
            set {
                alignVertical = value;
                Refresh();
            }
        }

        public BetterListViewImageAlignmentHorizontal AlignHorizontalImage {
            get { return alignHorizontalImage; }
            set {
                alignHorizontalImage = value;
                Refresh();
            }
        }

        public TextTrimming TextTrimming {
            get { return textTrimming; }
            set {
                textTrimming = value;
                Refresh();
            }
        }

        public BetterListViewColumnHeaderStyle Style {
            get { return style; }
            set {
                style = value;
                Refresh();
            }
        }

        public BetterListViewSortMethod SortMethod {
            get { return sortMethod; }
            set { sortMethod = value; }
        }

        // Data binding: the bound property shown in this column.
        public string DisplayMember {
            get { return displayMember; }
            set { displayMember = value ?? string.Empty; }
        }

        // Data binding: the bound property used as the key (wins over DisplayMember for sorting).
        public string ValueMember {
            get { return valueMember; }
            set { valueMember = value ?? string.Empty; }
        }

        public BetterListViewToolTipInfoCollection ToolTips {
            get { return toolTips; }
        }

        internal void Refresh() {
            if (listView != null) {
                listView.RefreshView();
            }
        }
    }

    public class BetterListViewGroup {
        internal BetterListView listView;

        private readonly BetterListViewItemCollection items;
        private string header;
        private Image image;
        private Font font;
        private Color foreColor = Color.Empty;
        private bool isExpanded = true;
        private TextAlignmentHorizontal headerAlignmentHorizontal = TextAlignmentHorizontal.Left;
        private BetterListViewImageAlignmentHorizontal headerAlignmentHorizontalImage = BetterListViewImageAlignmentHorizontal.Left;
        private readonly BetterListViewToolTipInfoCollection toolTips = new BetterListViewToolTipInfoCollection();

        public BetterListViewGroup()
            : this(string.Empty) {
        }

        public BetterListViewGroup(string header) {
            this.header = header ?? string.Empty;
            items = new BetterListViewItemCollection(this);
        }

        internal BetterListView ListView {
            get { return listView; }
        }

        public int Index {
            get { return listView == null ? -1 : listView.Groups.IndexOf(this); }
        }

        public BetterListViewAddress Address {
            get { return new BetterListViewAddress(this); }
        }

        // The items in this group (in list order when the group is in a list).
        public BetterListViewItemCollection Items {
            get { return items; }
        }

        public string Header {
            get { return header; }
            set {
                header = value ?? string.Empty;
                Refresh();
            }
        }

        public Image Image {
            get { return image; }
            set {
                image = value;
                Refresh();
            }
        }

        public Font Font {
            get {
                if (font != null) {
                    return font;
                }
                return listView != null ? listView.Font : Control.DefaultFont;
            }
            set {
                font = value;
                Refresh();
            }
        }

        public Color ForeColor {
            get {
                if (!foreColor.IsEmpty) {
                    return foreColor;
                }
                return listView != null ? listView.ForeColor : SystemColors.WindowText;
            }
            set {
                foreColor = value;
                Refresh();
            }
        }

        public bool IsExpanded {
            get { return isExpanded; }
            set {
                if (isExpanded == value) {
                    return;
                }
                isExpanded = value;
                Refresh();
            }
        }

        public TextAlignmentHorizontal HeaderAlignmentHorizontal {
            get { return headerAlignmentHorizontal; }
            set {
                headerAlignmentHorizontal = value;
                Refresh();
            }
        }

        public BetterListViewImageAlignmentHorizontal HeaderAlignmentHorizontalImage {
            get { return headerAlignmentHorizontalImage; }
            set {
                headerAlignmentHorizontalImage = value;
                Refresh();
            }
        }

        public BetterListViewToolTipInfoCollection ToolTips {
            get { return toolTips; }
        }

        public IEnumerator<BetterListViewItem> GetEnumerator() {
            return items.GetEnumerator();
        }

        internal void Refresh() {
            if (listView != null) {
                listView.RefreshView();
            }
        }
    }
}
