namespace ComponentOwl.Samples.CSharp {
    using System.Windows.Forms;

    using ComponentOwl.BetterListView;

    /// <summary>
    /// Item comparer that puts checked items before unchecked ones; items with the same check
    /// state keep the column comparison of the base comparer.
    /// </summary>
    internal sealed class CheckBoxItemComparer : BetterListViewItemComparer {
        // overrides

        public override int Compare(BetterListViewItem itemA, BetterListViewItem itemB) {
            if (itemA != null && itemB != null) {
                int checkStateComparison = GetCheckStateRank(itemA.CheckState).CompareTo(GetCheckStateRank(itemB.CheckState));

                if (checkStateComparison != 0) {
                    return checkStateComparison;
                }
            }

            return base.Compare(itemA, itemB);
        }

        // static methods

        /// <summary>
        /// Checked items come first, then indeterminate, then unchecked.
        /// </summary>
        private static int GetCheckStateRank(CheckState checkState) {
            switch (checkState) {
                case CheckState.Checked:
                    return 0;
                case CheckState.Indeterminate:
                    return 1;
                default:
                    return 2;
            }
        }
    }
}
