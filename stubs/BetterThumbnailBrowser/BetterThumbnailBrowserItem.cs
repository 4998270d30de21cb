// Stand-in for the thumbnail browser library: only what the Samples Explorer calls.

namespace ComponentOwl.BetterThumbnailBrowser {
    /// <summary>
    /// One thumbnail: the text shown under it and a user object.
    /// </summary>
    public class BetterThumbnailBrowserItem {
        public string Text { get; set; }

        public object Tag { get; set; }
    }
}
