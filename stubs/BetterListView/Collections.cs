// Stand-in for the BetterListView library: the collections of items, sub-items, columns, groups,
// selection, tooltips, check states and sort columns, and Set<T>.
// Enumerators walk the list by position, so a handler may change element properties while the
// samples enumerate.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView {

    // One type for four uses: the top-level items of a list, the child items of an item, the items
    // of a group, and a plain list (constructed by callers, event data, drag data).
    public class BetterListViewItemCollection : IEnumerable<BetterListViewItem> {
        private readonly List<BetterListViewItem> list = new List<BetterListViewItem>();
        private readonly BetterListView ownerListView;
        private readonly BetterListViewItem ownerItem;
        private readonly BetterListViewGroup ownerGroup;
        private bool orderDirty;

        public BetterListViewItemCollection(IEnumerable<BetterListViewItem> items) {
            if (items != null) {
                list.AddRange(items);
            }
        }

        internal BetterListViewItemCollection(BetterListView ownerListView) {
            this.ownerListView = ownerListView;
        }

        internal BetterListViewItemCollection(BetterListViewItem ownerItem) {
            this.ownerItem = ownerItem;
        }

        internal BetterListViewItemCollection(BetterListViewGroup ownerGroup) {
            this.ownerGroup = ownerGroup;
        }

        // True for the list's Items and an item's ChildItems: adding puts the item there.
        private bool IsTree {
            get { return ownerListView != null || ownerItem != null; }
        }

        private BetterListView TreeListView {
            get { return ownerListView ?? (ownerItem != null ? ownerItem.listView : null); }
        }

        internal List<BetterListViewItem> InnerList {
            get {
                EnsureOrder();
                return list;
            }
        }

        public int Count {
            get { return list.Count; }
        }

        public BetterListViewItem this[int index] {
            get { return InnerList[index]; }
        }

        public BetterListViewItem Add(BetterListViewItem item) {
            Insert(list.Count, item);
            return item;
        }

        public BetterListViewItem Add(string text) {
            return Add(new BetterListViewItem(text));
        }

        public BetterListViewItem Add(Image image, string text) {
            return Add(new BetterListViewItem(image, text));
        }

        public void AddRange(IEnumerable<BetterListViewItem> items) {
            InsertRange(list.Count, items);
        }

        public void AddRange(params BetterListViewItem[] items) {
            InsertRange(list.Count, items);
        }

        public void AddRange(string[] items) {
            List<BetterListViewItem> newItems = new List<BetterListViewItem>();
            foreach (string text in items) {
                newItems.Add(new BetterListViewItem(text));
            }
            InsertRange(list.Count, newItems);
        }

        public void Insert(int index, BetterListViewItem item) {
            InsertRange(index, new[] { item });
        }

        public void InsertRange(int index, IEnumerable<BetterListViewItem> items) {
            // A copy first: the source may be this collection or change while items move.
            List<BetterListViewItem> newItems = new List<BetterListViewItem>(items);
            BetterListView listView = TreeListView;
            if (listView != null) {
                listView.BeginSelectionBatch();
            }
            try {
                foreach (BetterListViewItem item in newItems) {
                    if (ownerGroup != null) {
                        item.Group = ownerGroup;
                    }
                    else if (IsTree) {
                        if (ReferenceEquals(item.ownerCollection, this)) {
                            if (item.index < index) {
                                index--;
                            }
                            RemoveCore(item);
                        }
                        else if (item.ownerCollection != null) {
                            item.ownerCollection.Remove(item);
                        }
                        index = Math.Max(0, Math.Min(index, list.Count));
                        list.Insert(index, item);
                        Renumber(index);
                        Attach(item);
                        index++;
                    }
                }
            }
            finally {
                if (listView != null) {
                    listView.EndSelectionBatch(0);
                }
            }
            Changed();
        }

        public void RemoveRange(IEnumerable<BetterListViewItem> items) {
            List<BetterListViewItem> oldItems = new List<BetterListViewItem>(items);
            BetterListView listView = TreeListView;
            if (listView != null) {
                listView.BeginSelectionBatch();
            }
            try {
                foreach (BetterListViewItem item in oldItems) {
                    Remove(item);
                }
            }
            finally {
                if (listView != null) {
                    listView.EndSelectionBatch(0);
                }
            }
        }

        public void Clear() {
            BetterListView listView = TreeListView;
            if (listView != null) {
                listView.BeginSelectionBatch();
            }
            try {
                BetterListViewItem[] oldItems = list.ToArray();
                list.Clear();
                foreach (BetterListViewItem item in oldItems) {
                    Detach(item);
                }
            }
            finally {
                if (listView != null) {
                    listView.EndSelectionBatch(0);
                }
            }
            Changed();
        }

        // Copies of the items (sub-items and child items included), in no list.
        public BetterListViewItem[] CloneToArray() {
            List<BetterListViewItem> source = InnerList;
            BetterListViewItem[] result = new BetterListViewItem[source.Count];
            for (int i = 0; i < result.Length; i++) {
                result[i] = source[i].Clone();
            }
            return result;
        }

        public void CopyTo(BetterListViewItem[] array, int index) {
            InnerList.CopyTo(array, index);
        }

        public IEnumerator<BetterListViewItem> GetEnumerator() {
            EnsureOrder();
            for (int i = 0; i < list.Count; i++) {
                yield return list[i];
            }
        }

        IEnumerator IEnumerable.GetEnumerator() {
            return GetEnumerator();
        }

        internal void Remove(BetterListViewItem item) {
            if (ReferenceEquals(item.ownerCollection, this)) {
                RemoveCore(item);
                Changed();
            }
        }

        // Reorders a list's or item's items in place (sorting); no item changes owner.
        internal void Reorder(IComparer<BetterListViewItem> comparer) {
            List<BetterListViewItem> sorted = StableSort(list, comparer);
            list.Clear();
            list.AddRange(sorted);
            Renumber(0);
        }

        internal static List<BetterListViewItem> StableSort(List<BetterListViewItem> source, IComparer<BetterListViewItem> comparer) {
            List<KeyValuePair<int, BetterListViewItem>> pairs = new List<KeyValuePair<int, BetterListViewItem>>(source.Count);
            for (int i = 0; i < source.Count; i++) {
                pairs.Add(new KeyValuePair<int, BetterListViewItem>(i, source[i]));
            }
            pairs.Sort(delegate(KeyValuePair<int, BetterListViewItem> a, KeyValuePair<int, BetterListViewItem> b) {
                int result = comparer.Compare(a.Value, b.Value);
                return result != 0 ? result : a.Key.CompareTo(b.Key);
            });
            List<BetterListViewItem> sorted = new List<BetterListViewItem>(source.Count);
            foreach (KeyValuePair<int, BetterListViewItem> pair in pairs) {
                sorted.Add(pair.Value);
            }
            return sorted;
        }

        // Group membership (called by BetterListViewItem.Group and the list).
        internal void AddMember(BetterListViewItem item) {
            if (ReferenceEquals(item.groupListed, ownerGroup)) {
                return;
            }
            if (ownerGroup.listView != null && !ReferenceEquals(item.listView, ownerGroup.listView)) {
                return;
            }
            item.groupListed = ownerGroup;
            list.Add(item);
            orderDirty = true;
        }

        internal void RemoveMember(BetterListViewItem item) {
            if (!ReferenceEquals(item.groupListed, ownerGroup)) {
                return;
            }
            item.groupListed = null;
            list.Remove(item);
        }

        internal void MarkOrderDirty() {
            orderDirty = true;
        }

        // A group in a list keeps its items in the list's order.
        private void EnsureOrder() {
            if (!orderDirty) {
                return;
            }
            orderDirty = false;
            if (ownerGroup != null && ownerGroup.listView != null) {
                list.Sort(delegate(BetterListViewItem a, BetterListViewItem b) { return a.index.CompareTo(b.index); });
            }
        }

        private void RemoveCore(BetterListViewItem item) {
            int index = item.index;
            if (index < 0 || index >= list.Count || !ReferenceEquals(list[index], item)) {
                index = list.IndexOf(item);
            }
            if (index < 0) {
                return;
            }
            list.RemoveAt(index);
            Renumber(index);
            Detach(item);
        }

        private void Renumber(int start) {
            for (int i = start; i < list.Count; i++) {
                list[i].index = i;
            }
        }

        private void Attach(BetterListViewItem item) {
            item.ownerCollection = this;
            item.parentItem = ownerItem;
            item.AssignSequence();
            BetterListView listView = TreeListView;
            item.SetListView(listView);
            if (listView != null) {
                listView.OnItemAttached(item);
            }
        }

        private void Detach(BetterListViewItem item) {
            BetterListView listView = item.listView;
            item.ownerCollection = null;
            item.parentItem = null;
            item.index = -1;
            item.SetListView(null);
            if (listView != null) {
                listView.OnItemDetached(item);
            }
        }

        private void Changed() {
            BetterListView listView = TreeListView;
            if (listView != null) {
                listView.OnItemsChanged();
            }
        }
    }

    public class BetterListViewSubItemCollection : IEnumerable<BetterListViewSubItem> {
        private readonly List<BetterListViewSubItem> list = new List<BetterListViewSubItem>();
        private readonly BetterListViewItem ownerItem;

        internal BetterListViewSubItemCollection(BetterListViewItem ownerItem) {
            this.ownerItem = ownerItem;
        }

        public int Count {
            get { return list.Count; }
        }

        public BetterListViewSubItem this[int index] {
            get { return list[index]; }
        }

        public BetterListViewSubItem Add(BetterListViewSubItem subItem) {
            subItem.item = ownerItem;
            subItem.index = list.Count;
            subItem.displayText = null;
            list.Add(subItem);
            ownerItem.Refresh();
            return subItem;
        }

        public void AddRange(params BetterListViewSubItem[] subItems) {
            foreach (BetterListViewSubItem subItem in subItems) {
                Add(subItem);
            }
        }

        // Column reordering: the cell moves with its column (missing cells before it are added
        // empty; an item without cells at either place is left as it is).
        internal void Move(int indexSource, int indexTarget) {
            if (Math.Min(indexSource, indexTarget) >= list.Count) {
                return;
            }
            while (list.Count <= Math.Max(indexSource, indexTarget)) {
                Add(new BetterListViewSubItem());
            }
            BetterListViewSubItem subItem = list[indexSource];
            list.RemoveAt(indexSource);
            list.Insert(indexTarget, subItem);
            for (int i = 0; i < list.Count; i++) {
                list[i].index = i;
                list[i].displayText = null;
            }
            ownerItem.Refresh();
        }

        public IEnumerator<BetterListViewSubItem> GetEnumerator() {
            for (int i = 0; i < list.Count; i++) {
                yield return list[i];
            }
        }

        IEnumerator IEnumerable.GetEnumerator() {
            return GetEnumerator();
        }
    }

    public class BetterListViewColumnHeaderCollection {
        private readonly List<BetterListViewColumnHeader> list = new List<BetterListViewColumnHeader>();
        private readonly BetterListView ownerListView;

        internal BetterListViewColumnHeaderCollection(BetterListView ownerListView) {
            this.ownerListView = ownerListView;
        }

        public int Count {
            get { return list.Count; }
        }

        public BetterListViewColumnHeader this[int index] {
            get { return list[index]; }
        }

        public BetterListViewColumnHeader Add(BetterListViewColumnHeader columnHeader) {
            columnHeader.listView = ownerListView;
            list.Add(columnHeader);
            ownerListView.RefreshView();
            return columnHeader;
        }

        public BetterListViewColumnHeader Add(string text, int width) {
            return Add(new BetterListViewColumnHeader(text, width));
        }

        public void AddRange(params BetterListViewColumnHeader[] columnHeaders) {
            foreach (BetterListViewColumnHeader columnHeader in columnHeaders) {
                Add(columnHeader);
            }
        }

        public void AddRange(string[] texts) {
            foreach (string text in texts) {
                Add(new BetterListViewColumnHeader { Text = text });
            }
        }

        public void Clear() {
            foreach (BetterListViewColumnHeader columnHeader in list) {
                columnHeader.listView = null;
            }
            list.Clear();
            ownerListView.OnColumnsCleared();
        }

        public IEnumerator<BetterListViewColumnHeader> GetEnumerator() {
            for (int i = 0; i < list.Count; i++) {
                yield return list[i];
            }
        }

        internal int IndexOf(BetterListViewColumnHeader columnHeader) {
            return list.IndexOf(columnHeader);
        }

        // Column reordering: moves a column to another position.
        internal void Move(int indexSource, int indexTarget) {
            BetterListViewColumnHeader columnHeader = list[indexSource];
            list.RemoveAt(indexSource);
            list.Insert(Math.Max(0, Math.Min(indexTarget, list.Count)), columnHeader);
            ownerListView.RefreshView();
        }
    }

    public class BetterListViewGroupCollection {
        private readonly List<BetterListViewGroup> list = new List<BetterListViewGroup>();
        private readonly BetterListView ownerListView;

        internal BetterListViewGroupCollection(BetterListView ownerListView) {
            this.ownerListView = ownerListView;
        }

        public int Count {
            get { return list.Count; }
        }

        public BetterListViewGroup this[int index] {
            get { return list[index]; }
        }

        public BetterListViewGroup Add(BetterListViewGroup group) {
            if (ReferenceEquals(group.listView, ownerListView)) {
                return group;
            }
            if (group.listView != null) {
                group.listView.Groups.Remove(group);
            }
            group.listView = ownerListView;
            list.Add(group);
            ownerListView.OnGroupAdded(group);
            return group;
        }

        public BetterListViewGroup Add(string header) {
            return Add(new BetterListViewGroup(header));
        }

        public void AddRange(params BetterListViewGroup[] groups) {
            foreach (BetterListViewGroup group in groups) {
                Add(group);
            }
        }

        public void AddRange(string[] headers) {
            foreach (string header in headers) {
                Add(header);
            }
        }

        public IEnumerator<BetterListViewGroup> GetEnumerator() {
            for (int i = 0; i < list.Count; i++) {
                yield return list[i];
            }
        }

        internal int IndexOf(BetterListViewGroup group) {
            return list.IndexOf(group);
        }

        internal void Remove(BetterListViewGroup group) {
            if (list.Remove(group)) {
                ownerListView.OnGroupRemoved(group);
                group.listView = null;
                ownerListView.RefreshView();
            }
        }

        internal void Clear() {
            foreach (BetterListViewGroup group in list.ToArray()) {
                Remove(group);
            }
        }
    }

    // The selected items of a list (live), or a fixed copy of them (event data).
    public class BetterListViewSelectedItemCollection : IEnumerable<BetterListViewItem> {
        private readonly BetterListView ownerListView;
        private readonly List<BetterListViewItem> copy;

        internal BetterListViewSelectedItemCollection(BetterListView ownerListView) {
            this.ownerListView = ownerListView;
        }

        internal BetterListViewSelectedItemCollection(IEnumerable<BetterListViewItem> items) {
            copy = new List<BetterListViewItem>(items);
        }

        private List<BetterListViewItem> Items {
            get { return ownerListView != null ? ownerListView.GetSelectedItemList() : copy; }
        }

        public int Count {
            get { return Items.Count; }
        }

        public BetterListViewItem this[int index] {
            get { return Items[index]; }
        }

        public void Add(BetterListViewItem item) {
            List<BetterListViewItem> items = new List<BetterListViewItem>(Items);
            items.Add(item);
            ownerListView.SetSelection(items, 0);
        }

        public void Clear() {
            ownerListView.SetSelection(new BetterListViewItem[0], 0);
        }

        // Replaces the selection.
        public void Set(IEnumerable<BetterListViewItem> items) {
            ownerListView.SetSelection(items, 0);
        }

        public IEnumerator<BetterListViewItem> GetEnumerator() {
            List<BetterListViewItem> items = Items;
            for (int i = 0; i < items.Count; i++) {
                yield return items[i];
            }
        }

        IEnumerator IEnumerable.GetEnumerator() {
            return GetEnumerator();
        }
    }

    // Indices (in Items, ascending) of the selected top-level items.
    public class BetterListViewSelectedIndexCollection {
        private readonly BetterListView ownerListView;

        internal BetterListViewSelectedIndexCollection(BetterListView ownerListView) {
            this.ownerListView = ownerListView;
        }

        private List<int> Indices {
            get {
                List<int> indices = new List<int>();
                foreach (BetterListViewItem item in ownerListView.GetSelectedItemList()) {
                    if (item.parentItem == null) {
                        indices.Add(item.index);
                    }
                }
                return indices;
            }
        }

        public int Count {
            get { return Indices.Count; }
        }

        public int this[int index] {
            get { return Indices[index]; }
        }

        // Replaces the selection; indices out of range are skipped.
        public void Set(IEnumerable<int> indices) {
            List<BetterListViewItem> items = new List<BetterListViewItem>();
            foreach (int index in indices) {
                if (index >= 0 && index < ownerListView.Items.Count) {
                    items.Add(ownerListView.Items[index]);
                }
            }
            ownerListView.SetSelection(items, 0);
        }
    }

    public class BetterListViewToolTipInfoCollection {
        private readonly List<BetterListViewToolTipInfo> list = new List<BetterListViewToolTipInfo>();

        internal BetterListViewToolTipInfoCollection() {
        }

        public void Add(BetterListViewToolTipInfo toolTipInfo) {
            if (toolTipInfo != null) {
                list.Add(toolTipInfo);
            }
        }

        public IEnumerator<BetterListViewToolTipInfo> GetEnumerator() {
            for (int i = 0; i < list.Count; i++) {
                yield return list[i];
            }
        }
    }

    // Check states parallel to an item list (CheckedItemsChanged).
    public class BetterListViewCheckStateCollection {
        private readonly List<CheckState> list;

        internal BetterListViewCheckStateCollection(IEnumerable<CheckState> checkStates) {
            list = new List<CheckState>(checkStates);
        }

        public CheckState this[int index] {
            get { return list[index]; }
        }

        public IEnumerator<CheckState> GetEnumerator() {
            return list.GetEnumerator();
        }
    }

    // The columns the list is sorted by, first key first.
    public class BetterListViewSortList {
        private readonly List<BetterListViewSortInfo> list = new List<BetterListViewSortInfo>();

        internal BetterListViewSortList() {
        }

        internal int Count {
            get { return list.Count; }
        }

        internal BetterListViewSortInfo this[int index] {
            get { return list[index]; }
        }

        internal void Add(BetterListViewSortInfo sortInfo) {
            list.RemoveAll(delegate(BetterListViewSortInfo info) { return info.ColumnIndex == sortInfo.ColumnIndex; });
            list.Add(sortInfo);
        }

        internal void Clear() {
            list.Clear();
        }

        internal int IndexOf(int columnIndex) {
            return list.FindIndex(delegate(BetterListViewSortInfo info) { return info.ColumnIndex == columnIndex; });
        }

        internal void Set(int index, BetterListViewSortInfo sortInfo) {
            list[index] = sortInfo;
        }

        public IEnumerator<BetterListViewSortInfo> GetEnumerator() {
            for (int i = 0; i < list.Count; i++) {
                yield return list[i];
            }
        }
    }
}

namespace ComponentOwl.BetterListView.Collections {

    // A set that enumerates in insertion order.
    public class Set<T> {
        private readonly List<T> list = new List<T>();
        private readonly HashSet<T> set = new HashSet<T>();

        public void Add(T item) {
            if (set.Add(item)) {
                list.Add(item);
            }
        }

        public bool Contains(T item) {
            return set.Contains(item);
        }

        public IEnumerator<T> GetEnumerator() {
            return list.GetEnumerator();
        }
    }
}
