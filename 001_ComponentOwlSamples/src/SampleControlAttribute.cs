using System;

namespace ComponentOwl.Samples {
    /// <summary>
    /// Marks a sample control with its name, group, hint and options; samples forms and the explorer list
    /// the types that carry it.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class, Inherited = false)]
    public sealed class SampleControlAttribute : Attribute {
        public SampleControlAttribute(string name, string group, string hint)
            : this(name, group, hint, SampleOptions.None) {
        }

        public SampleControlAttribute(string name, string group, string hint, SampleOptions options) {
            Name = name;
            Group = group;
            Hint = hint;
            Options = options;
        }

        public string Name { get; private set; }

        public string Group { get; private set; }

        public string Hint { get; private set; }

        public SampleOptions Options { get; private set; }
    }
}
