using System;

namespace ComponentOwl.Samples {
    /// <summary>
    /// Describes a samples program: the component's title, whether it is the Express edition, the language
    /// of the samples, and a link with its caption.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class, Inherited = false)]
    public sealed class SamplesFormAttribute : Attribute {
        public SamplesFormAttribute(string title, bool isExpress, string language, string url, string linkCaption) {
            Title = title;
            IsExpress = isExpress;
            Language = language;
            Url = url;
            LinkCaption = linkCaption;
        }

        public string Title { get; private set; }

        public bool IsExpress { get; private set; }

        public string Language { get; private set; }

        public string Url { get; private set; }

        public string LinkCaption { get; private set; }
    }
}
