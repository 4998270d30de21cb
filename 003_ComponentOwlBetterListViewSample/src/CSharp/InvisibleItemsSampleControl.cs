/*
 * Demonstrates two ways of hiding an item. Ten numbered items are split into two groups of five
 * inside an InvisibleItemListView, and a single click activates an item. In the first group the
 * handler sets the item's Visible property to false. In the second it stores false in Tag and
 * repaints, so InvisibleItemListView keeps the item in place but draws nothing for it.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.Globalization;
using ComponentOwl.Samples;
using ComponentOwl.BetterListView;


namespace ComponentOwl.BetterListView.Samples.CSharp
{
    /// <summary>
    /// Sample for hiding individual items.
    /// </summary>
    [SampleControl("Invisible Items", "Main features", "How to hide individual items.", SampleOptions.ViewSwitch)]
    [ToolboxItem(false)]
    internal sealed class InvisibleItemsSampleControl : SampleControl
    {
        /// <summary>
        /// Creates a new instance of this class.
        /// </summary>
        public InvisibleItemsSampleControl()
          : base(512, 256, false)
        {
            Assembly _assembly = Assembly.GetExecutingAssembly();
            imageHappy = Image.FromStream(_assembly.GetManifestResourceStream(PathIconHappy));
            imageSad = Image.FromStream(_assembly.GetManifestResourceStream(PathIconSad));

            InvisibleItemListView listview = new InvisibleItemListView();
            listview.BeginUpdate();

            BetterListViewGroup group0 = new BetterListViewGroup("Click on item to hide it using BetterListViewItem.Visible");
            // Even indices 0, 2 and 4 get the happy icon in bold, odd indices 1 and 3 the sad icon
            // in normal weight; the second loop repeats the same pattern.
            for (int i = 0; i < 5; i++)
            {
                BetterListViewItem item = new BetterListViewItem(i.ToString(CultureInfo.InvariantCulture));
                if ((i & 1) == 0)
                {
                    item.Image = imageHappy;
                    item.IsBold = true;
                }
                else
                {
                    item.Image = imageSad;
                    item.IsBold = false;
                }
                group0.Items.Add(item);
            }
            // Added first, so this group has Index 0, which the activation handler uses to pick
            // the hiding method.
            listview.Groups.Add(group0);

            BetterListViewGroup group1 = new BetterListViewGroup("Click on item to hide it using owner drawing");
            for (int i = 0; i < 5; i++)
            {
                BetterListViewItem item = new BetterListViewItem(i.ToString(CultureInfo.InvariantCulture));
                if ((i & 1) == 0)
                {
                    item.Image = imageHappy;
                    item.IsBold = true;
                }
                else
                {
                    item.Image = imageSad;
                    item.IsBold = false;
                }
                group1.Items.Add(item);
            }
            listview.Groups.Add(group1);

            // OneClick makes a single click raise ItemActivate, which drives the hiding.
            listview.Activation = ItemActivation.OneClick;
            listview.LayoutItemsThumbnails.ImageBorderType = ImageBorderType.None;
            listview.ShowGroups = true;

            listview.View = BetterListViewView.Thumbnails;

            listview.EndUpdate();

            listview.ItemActivate += ListViewItemActivate;

            // set controls from this CustomSampleControl
            SetControls(listview, null, new InvisibleItemsOptionsControl(listview));
        }

        private void ListViewItemActivate(object sender, BetterListViewItemActivateEventArgs eventArgs)
        {
            // Every item here belongs to one of the two groups, so Group is set; any group other
            // than the first falls to the owner-drawn branch.
            if (eventArgs.Item.Group.Index == 0)
                eventArgs.Item.Visible = false;
            else
            {
                // The boolean Tag is what OnDrawItem in InvisibleItemListView tests; Invalidate
                // and Refresh force a repaint so the blank item shows at once.
                eventArgs.Item.Tag = false;
                eventArgs.Item.Invalidate();
                eventArgs.Item.ListView.Refresh();
            }
        }

        private readonly Image imageHappy;
        private readonly Image imageSad;

        private const string PathIconHappy = "ComponentOwl.BetterListView.Samples.CSharp.Samples.InvisibleItemsSample.Resources.icon-happy.png";
        private const string PathIconSad = "ComponentOwl.BetterListView.Samples.CSharp.Samples.InvisibleItemsSample.Resources.icon-sad.png";
    }
}
