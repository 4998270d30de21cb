// Stand-in for the thumbnail browser library: only what the Samples Explorer calls.

using System.Drawing;

namespace ComponentOwl.BetterThumbnailBrowser {
    /// <summary>
    /// One thumbnail: the text shown under it, the image shown in it (none when null) and a user object.
    /// </summary>
    public class BetterThumbnailBrowserItem {
        public string Text { get; set; }

        public Image Image { get; set; }

        public object Tag { get; set; }
    }
}
