/*
 * Shows each of four samples in a form through SampleHost, drives it with input raised through the
 * controls' own protected handlers, and checks what it shows: tooltip texts, which context menu
 * opens and where, pixels of an off-screen render, and the nodes of an accessibility tree. WaitFor
 * pumps messages between polls so that results which may come later, such as tooltip text or an
 * owner-drawn tooltip, have time to appear. Each test disposes its form through using.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ComponentOwl.BetterListView;
using ComponentOwl.BetterListView.Samples.CSharp;
using Xunit;

namespace ComponentOwl.Samples.Tests {
    /// <summary>
    /// The Tooltips, Context Menus, Owner Drawing and Accessibility samples, each shown in a form as the gallery shows it.
    /// </summary>
    public class PresentationSampleTests {
        /// <summary>
        /// Passing the sample's own size keeps its designed width and height; only a zero size
        /// falls back to SampleHost's 400 by 300 default.
        /// </summary>
        private static Form ShowSample(SampleControl sample) {
            return SampleHost.Show(sample, sample.Width, sample.Height);
        }

        /// <summary>
        /// Polls every 10 ms and pumps messages in between, returning after about 3000 ms whether
        /// or not the condition holds, so the caller's assertion reports a miss.
        /// </summary>
        private static void WaitFor(Func<bool> condition) {
            var watch = Stopwatch.StartNew();
            while (!condition() && watch.ElapsedMilliseconds < 3000) {
                Application.DoEvents();
                System.Threading.Thread.Sleep(10);
            }
        }

        // The text of the tooltip that hovering the point brings up.
        private static string Hover(BetterListView.BetterListView listView, Point point) {
            // OnMouseMove is protected, so it is invoked by reflection with no button held, as a
            // plain hover at the point.
            typeof(Control).GetMethod("OnMouseMove", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(listView, new object[] { new MouseEventArgs(MouseButtons.None, 0, point.X, point.Y, 0) });
            WaitFor(() => listView.ToolTipText != null);
            return listView.ToolTipText;
        }

        [Fact]
        public void TooltipsShowTheTextTheSampleGivesEachPart() {
            var sample = new ToolTipsSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (ShowSample(sample)) {
                // item is the first top-level item, child its first child, and customItem the
                // second top-level item, which carries the custom-location and owner-drawn
                // tooltips.
                BetterListViewItem item = listView.Items[0], child = item.ChildItems[0], customItem = listView.Items[1];
                string drawn = null;
                // Records the text handed to DrawToolTip so the owner-drawn case is checked
                // against what is painted, not only against the property.
                listView.DrawToolTip += (sender, e) => drawn = e.ToolTipText;

                Assert.Equal("column header image", Hover(listView, UserInput.Middle(listView.GetBounds(listView.Columns[0]).BoundsImage)));
                Assert.Equal("group text", Hover(listView, UserInput.Middle(listView.GetBounds(listView.Groups[0]).BoundsText)));
                Assert.Equal("item expand button", Hover(listView, UserInput.Middle(item.Bounds.BoundsExpandButton)));
                Assert.Equal("child item check box", Hover(listView, UserInput.Middle(child.Bounds.BoundsCheckBox)));
                // The point is a third of the text width left of the middle, one sixth of the
                // width from the text's left edge: for text 90 pixels wide, the middle is at 45
                // and the point at 15.
                Assert.Equal("child item text", Hover(listView, UserInput.Middle(child.Bounds.SubItemBounds[0].BoundsText) - new Size(child.Bounds.SubItemBounds[0].BoundsText.Width / 3, 0)));
                Assert.Equal("sub-item image", Hover(listView, UserInput.Middle(item.Bounds.SubItemBounds[1].BoundsImage)));
                // Eight pixels in from the inner bounds' top-left corner, the location the sample
                // ties its custom tooltip to.
                Assert.Equal("ToolTip on custom location", Hover(listView, customItem.Bounds.BoundsInner.Location + new Size(8, 8)));
                Assert.Equal("Owner-drawn ToolTip text.", Hover(listView, UserInput.Middle(customItem.Bounds.SubItemBounds[1].BoundsInner)));
                // DrawToolTip may fire after Hover has returned, so the drawn text is awaited
                // before it is compared.
                WaitFor(() => drawn != null);
                Assert.Equal("Owner-drawn ToolTip text.", drawn);
                // A point 20 pixels from the left and bottom edges of the client area, away from
                // every checked part.
                Assert.Equal("Customized ToolTip on client area." + Environment.NewLine + "Such customized ToolTips can be used anywhere else.", Hover(listView, new Point(20, listView.ClientSize.Height - 20)));
            }
        }

        [Fact]
        public void ContextMenusOpenForThePartClickedAndWhereTheOptionsPlaceThem() {
            var sample = new ContextMenuSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (ShowSample(sample)) {
                BetterListViewItem item = listView.Items[0];
                // Strips and parts pair up by index: column header near the top, group text, item,
                // then the empty client area near the bottom.
                ContextMenuStrip[] strips = { listView.ContextMenuStripColumns, listView.ContextMenuStripGroups, listView.ContextMenuStripItems, listView.ContextMenuStrip };
                Point[] parts = { new Point(20, 8), UserInput.Middle(listView.GetBounds(listView.Groups[0]).BoundsText), UserInput.Middle(item.Bounds.BoundsOuter), new Point(20, listView.ClientSize.Height - 20) };
                for (int part = 0; part < parts.Length; part++) {
                    UserInput.Click(listView, parts[part], MouseButtons.Right);
                    // Each strip's Visible is compared with whether it is this part's strip, so
                    // exactly the expected menu is open and all others are closed.
                    Assert.Equal(strips.Select(strip => strip == strips[part]), strips.Select(strip => strip.Visible));
                    // Closing it leaves no menu open for the next part's check.
                    strips[part].Close();
                }

                // The right click selected the item: the keyboard opens its menu where the chosen option says.
                Rectangle selection = item.Bounds.BoundsSelection;
                // Keys are the option buttons' texts; values are in client coordinates and are
                // converted to screen coordinates for the comparison.
                var placements = new Dictionary<string, Point> {
                    { "Top left", listView.GetBounds(listView.Groups[0]).BoundsOuter.Location },
                    { "Windows Explorer-like", UserInput.Middle(selection) },
                    { "Default", new Point(selection.Left, selection.Bottom) }
                };
                List<RadioButton> options = GalleryTests.Find<RadioButton>(sample.OptionsControl).ToList();
                foreach (KeyValuePair<string, Point> placement in placements) {
                    // Single throws unless exactly one option has the placement's text.
                    RadioButton option = options.Single(button => button.Text == placement.Key);
                    UserInput.Click(option, new Point(5, 5));
                    // Shift+F10 is the keyboard's context-menu key, opening the menu for the
                    // selected item without a mouse position.
                    UserInput.Key(listView, Keys.Shift | Keys.F10);
                    Assert.True(listView.ContextMenuStripItems.Visible, placement.Key);
                    Assert.Equal(listView.PointToScreen(placement.Value), listView.ContextMenuStripItems.Bounds.Location);
                    listView.ContextMenuStripItems.Close();
                }
            }
        }

        [Fact]
        public void OwnerDrawingPaintsTheOverridesAndLeavesOutWhatTheySwitchOff() {
            var sample = new OwnerDrawSampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (ShowSample(sample))
            using (var bitmap = new Bitmap(listView.Width, listView.Height)) {
                var groupBounds = new Dictionary<int, BetterListViewGroupBounds>();
                // Registered before the render so that it captures each group's bounds as they are
                // drawn.
                listView.DrawGroupBackground += (sender, e) => groupBounds[e.Group.Index] = e.GroupBounds;
                listView.DrawToBitmap(bitmap, new Rectangle(Point.Empty, listView.Size));
                // Yields every pixel of the area, column by column; the area must lie inside the
                // bitmap.
                Func<Rectangle, IEnumerable<Color>> pixels = area => Enumerable.Range(area.Left, area.Width).SelectMany(x => Enumerable.Range(area.Top, area.Height).Select(y => bitmap.GetPixel(x, y)));
                // Dark enough to be text: every channel below 96.
                Predicate<Color> black = color => color.R < 96 && color.G < 96 && color.B < 96;

                // OnDrawBackground: a hatched background, not a plain fill.
                Assert.True(pixels(new Rectangle(560, 440, 60, 50)).Distinct().Count() > 2);
                // OnDrawColumnHeader: the second header gets a green gradient.
                Color header = bitmap.GetPixel(listView.GetBounds(listView.Columns[1]).BoundsOuter.Left + 20, 4);
                // Green must exceed both red and blue by more than 8, so grey or white header
                // pixels fail.
                Assert.True(header.G > header.R + 8 && header.G > header.B + 8, header.ToString());
                // OnDrawItem: the third item's text is left to the override (an outline in the middle), the first item's is not.
                Func<int, Rectangle> textStart = index => {
                    Rectangle text = listView.Items[index].Bounds.SubItemBounds[0].BoundsText;
                    return new Rectangle(text.Left, text.Top, 6, text.Height);
                };
                Assert.Contains(pixels(textStart(0)), black);
                Assert.DoesNotContain(pixels(textStart(2)), black);
                // OnDrawGroup: the second group gets its own dotted coral separator.
                int separatorY = (groupBounds[1].BoundsInner.Top + groupBounds[1].BoundsInner.Bottom) >> 1;
                // Looks in a 40 by 3 strip starting 10 pixels right of the group text, centred on
                // the separator line, for a pixel whose red exceeds its blue by more than 40.
                Assert.Contains(pixels(new Rectangle(groupBounds[1].BoundsText.Right + 10, separatorY - 1, 40, 3)), color => color.R > color.B + 40);
                // OnDrawItemBackground: the fourth item gets a blue gradient (seen right of the centred background image).
                Color background = bitmap.GetPixel(listView.Items[3].Bounds.BoundsInner.Right - 3, listView.Items[3].Bounds.BoundsInner.Top + 2);
                Assert.True(background.B > background.R + 8, background.ToString());
            }
        }

        [Fact]
        public void AccessibilityTreeListsTheItemsByName() {
            var sample = new AccessibilitySampleControl();
            var listView = (BetterListView.BetterListView) sample.Component;
            using (ShowSample(sample)) {
                TreeView tree = GalleryTests.Find<TreeView>(sample.ContentControl).Single();
                List<string> headers = Enumerable.Range(0, listView.Groups.Count).Select(group => listView.Groups[group].Header).ToList();
                // Children of the root node whose text is no group header are skipped, so only
                // group nodes are compared.
                List<TreeNode> groupNodes = tree.Nodes[0].Nodes.Cast<TreeNode>().Where(node => headers.Contains(node.Text)).ToList();
                // The tree lists the group nodes in the list view's group order, which lets the
                // loop pair them by index.
                Assert.Equal(headers, groupNodes.Select(node => node.Text));
                for (int group = 0; group < groupNodes.Count; group++) {
                    Assert.Equal(listView.Groups[group].Items.Select(item => item.Text), groupNodes[group].Nodes.Cast<TreeNode>().Select(node => node.Text));
                }
                // The accessible object of a shown item is where the item is on the screen.
                var first = (AccessibleObject) groupNodes[0].Nodes[0].Tag;
                // Accessible bounds are in screen coordinates, so the item's client bounds are
                // converted before comparing.
                Assert.Equal(listView.RectangleToScreen(listView.Groups[0].Items[0].Bounds.BoundsOuter), first.Bounds);
            }
        }
    }
}
