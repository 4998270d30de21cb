/*
 * Builds a sample list view that draws an embedded PNG behind a column of recipe ingredient items.
 * All setup runs between BeginUpdate and EndUpdate. The finished list view goes to the base
 * SampleControl through SetControls, together with a BackgroundImageOptionsControl bound to the
 * same instance.
 */
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using ComponentOwl.Samples;
namespace ComponentOwl.BetterListView.Samples.CSharp
{
    /// <summary>Sample control for displaying of semi-transparent image on control background.</summary>
    [ToolboxItem(false)]
    [SampleControl("Background Image", "Other features", "How to display semi-transparent image on background.", SampleOptions.None)]
    internal sealed class BackgroundImageSampleControl : SampleControl
    {
        /// <summary>
        /// Manifest resource name of the embedded picture. It must match the embedded resource's
        /// full name exactly, because GetManifestResourceStream returns null for an unknown name
        /// and the image load below then throws.
        /// </summary>
        private const string PathImage = "ComponentOwl.BetterListView.Samples.CSharp.Samples.BackgroundImageSample.Resources.background.png";

        public BackgroundImageSampleControl()
        {
            var sampleBetterListView = new BetterListView();
            sampleBetterListView.BeginUpdate();

            // The arguments turn off embedded color management and turn on image data validation,
            // so a damaged resource fails here rather than at paint time.
            sampleBetterListView.BackgroundImage = Image.FromStream(Assembly.GetExecutingAssembly().GetManifestResourceStream(PathImage), false, true);
            sampleBetterListView.View = BetterListViewView.SmallIcon;
            sampleBetterListView.Items.Add("groundnut oil");
            sampleBetterListView.Items.Add("1 tsp mustard seeds");
            sampleBetterListView.Items.Add("20 curry leaves ");
            sampleBetterListView.Items.Add("6 shallots, finely sliced");
            sampleBetterListView.Items.Add("4 garlic cloves, finely sliced");
            sampleBetterListView.Items.Add("1 x 2.5cm piece of ginger, finely sliced");
            sampleBetterListView.Items.Add("1 green chilli, finely sliced");
            sampleBetterListView.Items.Add("1 tbsp chilli powder");
            sampleBetterListView.Items.Add("1 tsp turmeric");
            sampleBetterListView.Items.Add("750g firm white fish cut into chunks");
            sampleBetterListView.Items.Add("1 x 400ml tin coconut milk");
            sampleBetterListView.Items.Add("1 x 400g tin of chopped tomatoes");
            sampleBetterListView.Items.Add("chopped coriander, basmati rice and naan bread");
            sampleBetterListView.AutoSizeItemsInDetailsView = true;
            sampleBetterListView.Font = WinFormsUtils.CreateFont(12f);
            // Details is the view the sample ends up showing, and it is the view that
            // AutoSizeItemsInDetailsView set above applies to.
            sampleBetterListView.View = BetterListViewView.Details;

            // Ends the update that BeginUpdate opened, so the image, items, font and view changes
            // are applied as one batch.
            sampleBetterListView.EndUpdate();

            this.SetControls(sampleBetterListView,
                             optionsControl: new BackgroundImageOptionsControl(sampleBetterListView));
        }
    }
}
