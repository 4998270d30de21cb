namespace ComponentOwl.BetterListView.Samples.CSharp {
    /// <summary>Represents placement of insertion mark for TaskListView.</summary>
    internal enum InsertionMarkPlacement {
        /// <summary>Insertion mark should be placed on the top of group text.</summary>
        InsideGroup,
        /// <summary>Insertion mark should be placed right below first BetterListViewItem.</summary>
        AfterFirstItem,
        /// <summary>Insertion mark should be placed at the beginning of hottop BetterListViewItem.</summary>
        InsideFirstItem,
        /// <summary>Insertion mark should be placed at the beginning of most top child BetterListViewItem.</summary>
        BeforeFirstChild,
        /// <summary>Insertion mark should be placed below the bottom child BetterListViewItem.</summary>
        AfterLastChildLevel1,
        /// <summary>Insertion mark should be placed below the bottom BetterListViewItem.</summary>
        AfterLastChildLevel0 }
}
