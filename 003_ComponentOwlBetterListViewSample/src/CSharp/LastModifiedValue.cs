namespace ComponentOwl.BetterListView.Samples.CSharp {
    /// <summary>Represents settings which user might change.</summary>
    /// <remarks>Value order is from most likely changed to less likely changed.</remarks>
    internal enum LastModifiedValue {
        /// <summary>No value modified.</summary>
        None,
        /// <summary>BetterListView.LayoutGroups.Size modified.</summary>
        GroupSize,
        /// <summary>BetterListView.LayoutGroups.TextPadding modified.</summary>
        GroupTextPadding,
        /// <summary>BetterListView.LayoutItems.Size modified.</summary>
        ItemSize,
        /// <summary>BetterListView.LayoutItems.OuterPadding modified.</summary>
        ItemOuterPadding,
        /// <summary>BetterListView.LayoutItems.InnerPadding modified.</summary>
        ItemInnerPadding }
}
