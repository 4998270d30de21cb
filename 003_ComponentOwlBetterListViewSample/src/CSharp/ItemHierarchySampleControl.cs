/*
 * Builds a three-level tree of folder and document items in a BetterListView with Details view.
 * The icons come from images embedded in the executing assembly, and several items share each
 * loaded image. The second level-1 folder starts collapsed. Once setup is done, the list view is
 * handed to an options control that receives a reference to it.
 */
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
    /// <summary>
    /// Provides an item hierarchy example to sample applications.
    /// </summary>
    [ToolboxItem(false)]
    [SampleControl("Item Hierarchy", "Main features", "Working with items in a tree structure.", SampleOptions.HasOptions | SampleOptions.Featured)]
    internal sealed class ItemHierarchySampleControl : SampleControl
    {
        #region Constants

        /// <summary>
        /// These strings must match the manifest resource names exactly. GetManifestResourceStream
        /// returns null for a name it does not find, and the image cannot then be loaded.
        /// </summary>
        private const string PathImageDocument1 = "ComponentOwl.BetterListView.Samples.CSharp.Samples.ItemHierarchySample.Resources.icon-document1.png";
        private const string PathImageDocument2 = "ComponentOwl.BetterListView.Samples.CSharp.Samples.ItemHierarchySample.Resources.icon-document2.png";
        private const string PathImageFolder = "ComponentOwl.BetterListView.Samples.CSharp.Samples.ItemHierarchySample.Resources.icon-folder.png";
        private const string PathImageFolderDocument = "ComponentOwl.BetterListView.Samples.CSharp.Samples.ItemHierarchySample.Resources.icon-folder-document.png";

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ItemHierarchySampleControl"/> class.
        /// </summary>
        public ItemHierarchySampleControl()
        {
            BetterListView betterListView = new BetterListView();
            betterListView.BeginUpdate();

            #region Setup Content

            // Images
            Assembly assembly = Assembly.GetExecutingAssembly();
            // Each image is loaded once and then shared by every item that uses the same icon.
            Image imageDocument1 = Image.FromStream(assembly.GetManifestResourceStream(PathImageDocument1));
            Image imageDocument2 = Image.FromStream(assembly.GetManifestResourceStream(PathImageDocument2));
            Image imageFolder = Image.FromStream(assembly.GetManifestResourceStream(PathImageFolder));
            Image imageFolderDocument = Image.FromStream(assembly.GetManifestResourceStream(PathImageFolderDocument));

            // Level 0 items
            betterListView.Items.AddRange(new[] {
                new BetterListViewItem(imageFolder, "Documents"),
                new BetterListViewItem(imageFolder, "Notes") });

            // Level 1 items
            betterListView.Items[0].ChildItems.AddRange(new[] {
                new BetterListViewItem(imageFolderDocument, "Alice's Documents"),
                new BetterListViewItem(imageFolderDocument, "Bob's Documents") });

            // Level 2 items
            betterListView.Items[0].ChildItems[0].ChildItems.AddRange(new[] {
                new BetterListViewItem(imageDocument1, "How to deal with Bob in 13 easy steps.pdf"),
                new BetterListViewItem(imageDocument1, "Driving an electric SUV.pdf"),
                new BetterListViewItem(imageDocument1, "Guidelines for space hotel visitors.pdf") });
            // The children of the second level-1 folder are added here; they stay hidden while
            // that folder is collapsed.
            betterListView.Items[0].ChildItems[1].ChildItems.AddRange(new[] {
                new BetterListViewItem(imageDocument1, "How to deal with Alice in 10 super-easy steps.pdf"),
                new BetterListViewItem(imageDocument1, "Cooking for fools.pdf"),
                new BetterListViewItem(imageDocument2, "Mastering the drunken boxing.pdf") });
            // The second root folder gets only document items, so this branch is two levels deep,
            // while the first branch is three.
            betterListView.Items[1].ChildItems.AddRange(new[] {
                new BetterListViewItem(imageDocument2, "Riemann conjecture proof.txt"),
                new BetterListViewItem(imageDocument2, "Component IQ test.txt"),
                new BetterListViewItem(imageDocument1, "Top websites of 2012.txt") });

            // Initial state
            betterListView.Items[0].ChildItems[1].IsExpanded = false;

            #endregion

            // Setup BetterListView
            betterListView.AutoSizeItemsInDetailsView = true;
            // The font is applied after the items are added but before EndUpdate, so the layout is
            // worked out once with the final font.
            betterListView.Font = WinFormsUtils.CreateFont();
            // Details view is set explicitly, and AutoSizeItemsInDetailsView applies only in that
            // view.
            betterListView.View = BetterListViewView.Details;

            // EndUpdate closes the batch opened with BeginUpdate, once all content and view
            // settings are in place.
            betterListView.EndUpdate();

            // Setup controls
            SetControls(betterListView, null, new ItemHierarchyOptionsControl(betterListView));
        }

        #endregion
    }
}
