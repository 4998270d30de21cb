namespace ComponentOwl.BetterListView.Samples.CSharp {
    /// <summary>Specifies data source type currently bound with a BetterListView.</summary>
    internal enum DataSourceType { ArrayString, ListPerson, DataTable, DataView }
}
