/*
 * Creates a grouped list view with CircularSelection turned on, so arrow-key navigation wraps
 * between the last and first items. A gray, italic, unselectable note item at the top explains how
 * to try this. Two groups of four items each follow it.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
    /// <summary>Sample control for enabling circular selection.</summary>
    [ToolboxItem(false)]
    [SampleControl("Circular Selection", "Other features",
        "How to keep selection jumping to the first item after reaching the last item and vice versa.")]
    internal sealed class CircularSelectionSampleControl : SampleControl
    {
        public CircularSelectionSampleControl()
        {
            var font = WinFormsUtils.CreateFont(10f);
            var sampleBetterListView = new BetterListView();
            sampleBetterListView.BeginUpdate();

            // Selectable is false, so keyboard navigation cannot land on this instruction item.
            // Its text contains three NewLine breaks, which splits it into four lines.
            sampleBetterListView.Items.Add(new BetterListViewItem
                {
                    Font = new Font(font, FontStyle.Italic),
                    ForeColor = SystemColors.GrayText,
                    Selectable = false,
                    Text = string.Format("NOTE:{0}" +
                                         "Press down arrow key while the last item is focused/selected{0}or{0}" +
                                         "up arrow key while the first item is focused/selected.", Environment.NewLine)
                });

            // The outer loop uses only the first two suffixes as group names, while the inner loop
            // uses all four as item ordinals. For example, i = 0 and k = 3 give "fourth item of
            // the first group".
            var suffixes = new string[]
                {
                    "first", "second", "third", "fourth"
                };
            for (int i = 0; i < 2; i++)
            {
                var group = new BetterListViewGroup(suffixes[i] + " group");
                for (int k = 0; k < 4; k++)
                {
                    group.Items.Add(suffixes[k] + " item of the " + group.Header);
                }
                sampleBetterListView.Groups.Add(group);
            }

            sampleBetterListView.AutoSizeItemsInDetailsView = true;
            sampleBetterListView.Font = font;
            sampleBetterListView.CircularSelection = true;
            // Four lines is exactly enough for the note's four-line text to appear without being
            // cut off.
            sampleBetterListView.LayoutItemsCurrent.MaximumTextLines = 4;
            // Hides the default group's header.
            sampleBetterListView.ShowDefaultGroupHeader = false;
            sampleBetterListView.ShowGroups = true;

            sampleBetterListView.EndUpdate();

            this.SetControls(sampleBetterListView);
        }
    }
}
