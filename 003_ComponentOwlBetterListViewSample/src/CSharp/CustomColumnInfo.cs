/*
 * Immutable record of a column's header text and two member names, set once by a constructor and
 * only read afterwards; DataSources returns arrays of these with each data source it builds.
 */
namespace ComponentOwl.BetterListView.Samples.CSharp
{
    internal sealed class CustomColumnInfo
    {
        private readonly string text;
        private readonly string displayMember;
        private readonly string valueMember;

        #region  Public Properties

        public string Text
        {
            get { return this.text; }
        }

        public string DisplayMember
        {
            get { return this.displayMember; }
        }

        public string ValueMember
        {
            get { return this.valueMember; }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Chains to the three-argument constructor, so every field is assigned in one place.
        /// </summary>
        public CustomColumnInfo(string text, string displayMember) : this(text, displayMember, string.Empty) { }

        public CustomColumnInfo(string text, string displayMember, string valueMember)
        {
            this.text = text;
            this.displayMember = displayMember;
            this.valueMember = valueMember;
        }

        #endregion
    }
}
