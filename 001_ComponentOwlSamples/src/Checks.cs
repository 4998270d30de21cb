using System;
using System.Collections;

namespace ComponentOwl.Samples {
    /// <summary>
    /// Argument checks; each throws the matching argument exception naming the parameter.
    /// </summary>
    public static class Checks {
        /// <summary>
        /// Rejects null and the empty string.
        /// </summary>
        public static void CheckString(string value, string name) {
            CheckNotNull(value, name);
            if (value.Length == 0)
                throw new ArgumentException("The string must not be empty.", name);
        }

        public static void CheckNotNull(object value, string name) {
            if (value == null)
                throw new ArgumentNullException(name);
        }

        /// <summary>
        /// Rejects a null collection and a collection that holds null.
        /// </summary>
        public static void CheckCollection(IEnumerable value, string name) {
            CheckNotNull(value, name);
            foreach (object item in value) {
                if (item == null)
                    throw new ArgumentException("The collection must not contain null.", name);
            }
        }

        /// <summary>
        /// Rejects a value that is not an instance of the given type.
        /// </summary>
        public static void CheckType(object value, Type type, string name) {
            CheckNotNull(value, name);
            if (!type.IsInstanceOfType(value))
                throw new ArgumentException("The value must be of type " + type.FullName + ".", name);
        }
    }
}
