namespace ComponentOwl.BetterListView.Samples.CSharp {
    /// <summary>Specifies how column header is currently bound to subitems.</summary>
    internal enum ColumnBindingMethod { None, Enabled, Custom }
}
