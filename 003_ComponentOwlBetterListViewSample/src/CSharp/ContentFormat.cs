namespace ComponentOwl.BetterListView.Samples.CSharp {
    /// <summary>Specifies serialization format of BetterListView.</summary>
    internal enum ContentFormat { Undefined, Xml, Binary }
}
