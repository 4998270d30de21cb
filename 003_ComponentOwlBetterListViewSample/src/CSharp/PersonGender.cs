namespace ComponentOwl.BetterListView.Samples.CSharp {
    /// <summary>Specifies gender of a Person.</summary>
    internal enum PersonGender {
        /// <summary>Person is male.</summary>
        Male,
        /// <summary>Person is female.</summary>
        Female }
}
