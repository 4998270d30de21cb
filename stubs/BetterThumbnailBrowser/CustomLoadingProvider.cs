// Stand-in for the thumbnail browser library: only what the Samples Explorer calls.

using System.Drawing;

namespace ComponentOwl.BetterThumbnailBrowser {
    /// <summary>
    /// Loads the items of the browser given to the constructor, which then uses this provider. For each item
    /// the browser calls <see cref="LoadItemAsync"/> off the UI thread and then <see cref="LoadItemSync"/> on
    /// the UI thread with the data the first produced.
    /// </summary>
    public abstract class CustomLoadingProvider {
        protected CustomLoadingProvider(BetterThumbnailBrowser thumbnailBrowser) {
            thumbnailBrowser.LoadingProvider = this;
        }

        /// <summary>
        /// Runs off the UI thread; must not touch controls.
        /// </summary>
        protected virtual void LoadItemAsync(BetterThumbnailBrowserItem item, Size targetImageSize, out ILoadingProviderData data) {
            data = null;
        }

        /// <summary>
        /// Runs on the UI thread after <see cref="LoadItemAsync"/> for the same item; the data may be null.
        /// </summary>
        protected virtual void LoadItemSync(BetterThumbnailBrowserItem item, ILoadingProviderData data) {
        }

        internal void RunLoadItemAsync(BetterThumbnailBrowserItem item, Size targetImageSize, out ILoadingProviderData data) {
            LoadItemAsync(item, targetImageSize, out data);
        }

        internal void RunLoadItemSync(BetterThumbnailBrowserItem item, ILoadingProviderData data) {
            LoadItemSync(item, data);
        }
    }
}
