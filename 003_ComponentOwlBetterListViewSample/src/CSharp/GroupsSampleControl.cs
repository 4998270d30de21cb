/*
 * Builds the grouping demo. Two embedded PNG resources are decoded into a group icon and an item
 * icon. A BetterListView is then filled with three groups and seven items inside one
 * BeginUpdate/EndUpdate block and handed to SetControls with a GroupsOptionsControl bound to the
 * same list. Items are added to the list first and attached to groups by index afterwards, so the
 * order of the AddRange calls decides which group each item joins.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Reflection;
using System.Windows.Forms;
using System.ComponentModel;
using ComponentOwl.Samples;
using ComponentOwl.BetterListView;


namespace ComponentOwl.BetterListView.Samples.CSharp
{
    /// <summary>
    /// Main sample for basics on grouping items.
    /// </summary>
    [SampleControl("Groups", "Main features", "How to display items in collapsible groups.", SampleOptions.ViewSwitch)]
    [ToolboxItem(false)]
    internal sealed class GroupsSampleControl : SampleControl
    {
        /// <summary>
        /// Creates a new instance of this class.
        /// </summary>
        public GroupsSampleControl() {
            Assembly _assembly = Assembly.GetExecutingAssembly();

            // GetManifestResourceStream returns null when the name does not match an embedded
            // resource, so a renamed or moved PNG makes construction fail on these lines.
            Image _imageGroup = Image.FromStream(_assembly.GetManifestResourceStream(PathIconGroup));
            Image _imageItem = Image.FromStream(_assembly.GetManifestResourceStream(PathIconItem));

            BetterListView listview = new BetterListView();

            listview.BeginUpdate();

            // All three groups share the one group image object; only the second group gets its
            // own italic serif font and gray text colour to set it apart.
            BetterListViewGroup _group1 = new BetterListViewGroup("Pictures in Stock");
            _group1.Image = _imageGroup;
            BetterListViewGroup _group2 = new BetterListViewGroup("Sold Out Items");
            _group2.Image = _imageGroup;
            _group2.Font = new Font(FontFamily.GenericSerif, 11, FontStyle.Italic);
            _group2.ForeColor = Color.DarkGray;
            BetterListViewGroup _group3 = new BetterListViewGroup("Other Items");
            _group3.Image = _imageGroup;

            // add groups
            listview.Groups.AddRange(new BetterListViewGroup[] { _group1, _group2, _group3});

            // add items
            listview.Items.AddRange(new BetterListViewItem[] { new BetterListViewItem(_imageItem, "Blue Mountain"),
                                                               new BetterListViewItem(_imageItem, "Sleeping in the Clouds"),
                                                               new BetterListViewItem(_imageItem, "Total Awakening"),
                                                               new BetterListViewItem(_imageItem, "Painter's Impression"),
                                                               new BetterListViewItem(_imageItem, "Story of Chucky"),
                                                               new BetterListViewItem(_imageItem, "Supernovae"),
                                                               new BetterListViewItem(_imageItem, "Item without group lingers in the 'Default' group")});

            // bind items to groups
            listview.Groups[0].Items.AddRange(new BetterListViewItem[]
            {
                listview.Items[0], listview.Items[1], listview.Items[2]
            });

            // Groups[1] is the second group because AddRange keeps array order; items 3 to 5 go
            // there, group three receives nothing, and item 6 is left without a group.
            listview.Groups[1].Items.AddRange(new BetterListViewItem[]
            {
                listview.Items[3], listview.Items[4], listview.Items[5]
            });

            // automatically resize items on operations in details view
            listview.AutoSizeItemsInDetailsView = true;

            listview.FontItems = WinFormsUtils.CreateFont();

            // Removes the frame drawn around images in thumbnails view.
            listview.LayoutItemsThumbnails.ImageBorderType = ImageBorderType.None;

            listview.EndUpdate();

            // set controls from this CustomSampleControl
            SetControls(listview, null, new GroupsOptionsControl(listview));
        }

        /// <summary>
        /// These strings must match the embedded resource names exactly, or the constructor cannot
        /// load the icons.
        /// </summary>
        private const string PathIconGroup = "ComponentOwl.BetterListView.Samples.CSharp.Samples.GroupsSample.Resources.icon-group.png";
        private const string PathIconItem = "ComponentOwl.BetterListView.Samples.CSharp.Samples.GroupsSample.Resources.icon-item.png";
    }
}
