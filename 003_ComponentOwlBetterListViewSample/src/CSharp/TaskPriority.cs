namespace ComponentOwl.BetterListView.Samples.CSharp {
    /// <summary>Represent how urgent is one task against the other.</summary>
    /// <remarks>Priority value order is reflected in item group order (the lesser is the item group order).</remarks>
    internal enum TaskPriority {
        /// <summary>Priority not set yet.</summary>
        None,
        /// <summary>Low priority task.</summary>
        Low,
        /// <summary>Medium (default) priority task.</summary>
        Medium,
        /// <summary>High priority task.</summary>
        High,
        /// <summary>Urgent priority task.</summary>
        Urgent }
}
