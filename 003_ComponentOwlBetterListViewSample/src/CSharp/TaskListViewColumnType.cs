namespace ComponentOwl.BetterListView.Samples.CSharp {
    /// <summary>Represents task view's columns categories.</summary>
    internal enum TaskListViewColumnType {
        /// <summary>No specific type.</summary>
        None,
        /// <summary>Column for BetterListViewColumnDefaults.Name.</summary>
        Name,
        /// <summary>Column for task priorities.</summary>
        Priority,
        /// <summary>Column for date created values.</summary>
        DateCreated,
        /// <summary>Column for percent values.</summary>
        PercentDone,
        /// <summary>Column for custom values.</summary>
        Urgent }
}
