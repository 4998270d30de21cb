namespace ComponentOwl.BetterListView.Samples.CSharp {
    /// <summary>Represent options for comparing BetterListViewItems.</summary>
    internal enum ItemComparerType {
        /// <summary>Use default item comparer (set null to Property ItemComparer)</summary>
        Default,
        /// <summary>Use Natural BetterListView.SortOrder.CompareItem.</summary>
        Natural,
        /// <summary>Use custom, user defined BetterListView.SortOrder.CompareItem.</summary>
        Custom
    }
}
