// Stand-in for the thumbnail browser library: only what the Samples Explorer calls.

namespace ComponentOwl.BetterThumbnailBrowser {
    /// <summary>
    /// Data that a loading provider gathers off the UI thread for one item and receives back on the UI thread.
    /// </summary>
    public interface ILoadingProviderData {
    }
}
