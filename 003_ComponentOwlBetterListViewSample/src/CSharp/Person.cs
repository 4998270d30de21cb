using System;
using System.ComponentModel;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
    /// <summary>
    /// Declares no change notification, so setting a property in code is not announced to bound
    /// controls.
    /// </summary>
    internal sealed class Person
    {
        #region Public properties

        /// <summary>Gets or sets the name.</summary>
        /// <value>The name.</value>
        public string Name
        {
            get; set;
        }

        /// <summary>Gets or sets the age.</summary>
        /// <value>The age.</value>
        [DisplayName("Age (years)")]
        public short Age
        {
            get; set;
        }

        /// <summary>Gets or sets the gender.</summary>
        /// <value>The gender.</value>
        public PersonGender Gender
        {
            get; set;
        }

        #endregion

        #region Constructors

        /// <summary>
        /// List binding needs a public parameterless constructor to create new items; those start
        /// with an empty name, age 20 and Male.
        /// </summary>
        public Person() : this(string.Empty, 20, PersonGender.Male)
        {
        }

        public Person(string name, short age, PersonGender gender)
        {
            this.Name = name;
            this.Age = age;
            this.Gender = gender;
        }

        #endregion

        #region Public methods

        /// <summary>
		/// Returns a <see cref="T:System.String" /> that represents the current <see cref="T:System.Object" />.
		/// </summary>
		/// <returns>
		/// A <see cref="T:System.String" /> that represents the current <see cref="T:System.Object" />.
		/// </returns>
		public override string ToString()
        {
            // This is the text shown wherever the object is displayed through ToString; it is
            // empty for a default-constructed Person.
            return this.Name;
        }

        #endregion
    }
}
