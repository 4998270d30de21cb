// Stand-in for the BetterListView library: item comparers and sort column information.
using System;
using System.Collections.Generic;
using System.Globalization;

namespace ComponentOwl.BetterListView {

    public class BetterListViewSortInfo {
        internal BetterListViewSortInfo(int columnIndex, bool orderAscending) {
            ColumnIndex = columnIndex;
            OrderAscending = orderAscending;
        }

        public int ColumnIndex { get; private set; }

        public bool OrderAscending { get; private set; }
    }

    // Compares items column by column along the sort list: by SubItem.Key where both cells have
    // one (numbers and dates by value) and always for KeyComparer columns, else (and on equal
    // keys) by text.
    public class BetterListViewItemComparer : IComparer<BetterListViewItem> {
        private readonly List<BetterListViewSortInfo> sortInfos = new List<BetterListViewSortInfo>();
        private readonly List<BetterListViewSortMethod> sortMethods = new List<BetterListViewSortMethod>();

        // useSortMethods: compare each column the way its SortMethod says (else all by text).
        public void SetSortList(BetterListViewSortList sortList, BetterListViewColumnHeaderCollection columns, bool useSortMethods) {
            sortInfos.Clear();
            sortMethods.Clear();
            foreach (BetterListViewSortInfo sortInfo in sortList) {
                sortInfos.Add(sortInfo);
                BetterListViewSortMethod method = BetterListViewSortMethod.ItemComparer;
                if (useSortMethods && columns != null && sortInfo.ColumnIndex >= 0 && sortInfo.ColumnIndex < columns.Count) {
                    method = columns[sortInfo.ColumnIndex].SortMethod;
                }
                sortMethods.Add(method);
            }
        }

        public virtual int Compare(BetterListViewItem itemA, BetterListViewItem itemB) {
            if (ReferenceEquals(itemA, itemB)) {
                return 0;
            }
            if (itemA == null) {
                return -1;
            }
            if (itemB == null) {
                return 1;
            }
            for (int i = 0; i < sortInfos.Count; i++) {
                int column = sortInfos[i].ColumnIndex;
                BetterListViewSubItem subItemA = column >= 0 && column < itemA.SubItems.Count ? itemA.SubItems[column] : null;
                BetterListViewSubItem subItemB = column >= 0 && column < itemB.SubItems.Count ? itemB.SubItems[column] : null;
                string textA = subItemA != null ? subItemA.Text : string.Empty;
                string textB = subItemB != null ? subItemB.Text : string.Empty;
                object keyA = subItemA != null ? subItemA.Key : null;
                object keyB = subItemB != null ? subItemB.Key : null;
                int result = 0;
                if (sortMethods[i] == BetterListViewSortMethod.KeyComparer || (keyA != null && keyB != null)) {
                    result = CompareKeys(keyA, keyB);
                }
                if (result == 0) {
                    result = CompareText(textA, textB);
                }
                if (result != 0) {
                    return sortInfos[i].OrderAscending ? result : -result;
                }
            }
            return 0;
        }

        internal virtual int CompareText(string textA, string textB) {
            return string.Compare(textA, textB, StringComparison.CurrentCultureIgnoreCase);
        }

        private static int CompareKeys(object keyA, object keyB) {
            if (keyA == null || keyB == null) {
                return keyA == null ? (keyB == null ? 0 : -1) : 1;
            }
            if (keyA.GetType() == keyB.GetType() && keyA is IComparable) {
                return ((IComparable)keyA).CompareTo(keyB);
            }
            if (keyA is IConvertible && keyB is IConvertible && !(keyA is string) && !(keyB is string)) {
                try {
                    return Convert.ToDecimal(keyA, CultureInfo.InvariantCulture).CompareTo(Convert.ToDecimal(keyB, CultureInfo.InvariantCulture));
                }
                catch (Exception) {
                    // not numbers: compared as text below
                }
            }
            return string.Compare(Convert.ToString(keyA, CultureInfo.CurrentCulture), Convert.ToString(keyB, CultureInfo.CurrentCulture), StringComparison.CurrentCultureIgnoreCase);
        }
    }

    // Natural (alphanumeric) order: digit runs compare by their numeric value ("item 9" < "item 10").
    public class BetterListViewNaturalItemComparer : BetterListViewItemComparer {
        public BetterListViewNaturalItemComparer() {
        }

        internal override int CompareText(string textA, string textB) {
            int indexA = 0;
            int indexB = 0;
            while (indexA < textA.Length && indexB < textB.Length) {
                if (char.IsDigit(textA[indexA]) && char.IsDigit(textB[indexB])) {
                    int endA = indexA;
                    while (endA < textA.Length && char.IsDigit(textA[endA])) {
                        endA++;
                    }
                    int endB = indexB;
                    while (endB < textB.Length && char.IsDigit(textB[endB])) {
                        endB++;
                    }
                    string digitsA = textA.Substring(indexA, endA - indexA).TrimStart('0');
                    string digitsB = textB.Substring(indexB, endB - indexB).TrimStart('0');
                    int result = digitsA.Length.CompareTo(digitsB.Length);
                    if (result == 0) {
                        result = string.CompareOrdinal(digitsA, digitsB);
                    }
                    if (result != 0) {
                        return result;
                    }
                    indexA = endA;
                    indexB = endB;
                }
                else {
                    int result = string.Compare(textA, indexA, textB, indexB, 1, StringComparison.CurrentCultureIgnoreCase);
                    if (result != 0) {
                        return result;
                    }
                    indexA++;
                    indexB++;
                }
            }
            return (textA.Length - indexA).CompareTo(textB.Length - indexB);
        }
    }
}
