namespace ComponentOwl.BetterListView.Samples.CSharp {
    /// <summary>Specifies how BetterListViewGroups are layed out on view.</summary>
    internal enum GroupLayout { Vertical, Horizontal, Custom }
}
