/*
 * Supplies sample controls to a thumbnail browser. The asynchronous step does no work and passes
 * on null data, and the synchronous step creates an item's control from its type.
 */
using System;
using System.Drawing;

using ComponentOwl.BetterThumbnailBrowser;
using ComponentOwl.Samples;


namespace ComponentOwl.SamplesExplorer {

    /// <summary>
    /// Implements <see cref="CustomLoadingProvider"/> for the application.
    /// </summary>

    internal sealed class SamplesLoadingProvider : CustomLoadingProvider {

        #region Class interface

        public SamplesLoadingProvider(BetterThumbnailBrowser.BetterThumbnailBrowser thumbnailBrowser    ) : base( thumbnailBrowser )
        {
        }

        #endregion

        #region Overridden protected members

        /// <inheritdoc/>
        protected override void LoadItemAsync(BetterThumbnailBrowserItem item, Size targetImageSize, out ILoadingProviderData data)
        {
            data = null ;
        }

        /// <inheritdoc/>
        protected override void LoadItemSync(BetterThumbnailBrowserItem item, ILoadingProviderData data)
        {
            // Every browser item's Tag must hold a SampleItem; any other object fails this cast.
            SampleItem  sampleItem  =  (SampleItem) item.Tag ;

            // A control created on an earlier load is reused rather than created again.
            if ( sampleItem.SampleControl != null )
                return ;

            // The type needs a public parameterless constructor and must implement ISampleControl,
            // or this line throws.
            sampleItem.SampleControl  =  (ISampleControl) Activator.CreateInstance(sampleItem.SampleControlType) ;
        }

        #endregion

    }

}
