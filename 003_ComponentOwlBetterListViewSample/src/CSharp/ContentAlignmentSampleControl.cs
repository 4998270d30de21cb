/*
 * Builds a grouped list view that shows how images and text can be placed in column headers,
 * groups, items and sub-items. Three embedded PNG images are read from the executing assembly.
 * Columns, groups and items are then added between BeginUpdate and EndUpdate, and the finished
 * list view is passed to SetControls. Groups are added before items because each item picks its
 * group by index.
 */
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using ComponentOwl.BetterListView;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp {
 // Some of the content in this sample is dependent on resource files.

 [SampleControl("Content Alignment", "Main features",
  "How to arbitrarily align images and text in column headers, items, sub-items and groups.")]
 [ToolboxItem(false)]
 internal sealed class ContentAlignmentSampleControl : SampleControl {
  /// <summary>
  /// Full manifest resource names of the embedded icons. GetManifestResourceStream returns null for
  /// a name that matches no embedded resource, so these strings must match the resource names
  /// exactly.
  /// </summary>
  private const string PathImageColumn = @"ComponentOwl.BetterListView.Samples.CSharp.Samples.ContentAlignmentSample.Resources.icon-column.png";
  private const string PathImageGroup = @"ComponentOwl.BetterListView.Samples.CSharp.Samples.ContentAlignmentSample.Resources.icon-group.png";
  private const string PathImageItem = @"ComponentOwl.BetterListView.Samples.CSharp.Samples.ContentAlignmentSample.Resources.icon-item.png";
  //--------------------------------------
  public ContentAlignmentSampleControl() {
   Assembly thisAssembly = Assembly.GetExecutingAssembly();
   // Each image is loaded once, and the same Image instance is shared by every element that shows
   // it.
   Image imageColumn = Image.FromStream(thisAssembly.GetManifestResourceStream(ContentAlignmentSampleControl.PathImageColumn));
   Image imageGroup = Image.FromStream(thisAssembly.GetManifestResourceStream(ContentAlignmentSampleControl.PathImageGroup));
   Image imageItem = Image.FromStream(thisAssembly.GetManifestResourceStream(ContentAlignmentSampleControl.PathImageItem));

   BetterListView listView = new BetterListView();
   listView.BeginUpdate();

   // All four headers use the same image. The first three vary vertical alignment as Top, Middle
   // and Bottom, and the last two also set the image's horizontal alignment, Left then Right. The
   // fourth header has no text and is narrower at 64, so only its image is positioned.
   listView.Columns.AddRange(
    new BetterListViewColumnHeader() {
     AlignVertical = TextAlignmentVertical.Top,
     Image = imageColumn,
     Text = "Top",
     Width = 144
    },
    new BetterListViewColumnHeader() {
     AlignVertical = TextAlignmentVertical.Middle,
     Image = imageColumn,
     Text = "Middle",
     Width = 144
    },
    new BetterListViewColumnHeader() {
     AlignHorizontalImage = BetterListViewImageAlignmentHorizontal.Left,
     AlignVertical = TextAlignmentVertical.Bottom,
     Image = imageColumn,
     Text = "Bottom",
     Width = 144
    },
    new BetterListViewColumnHeader() {
     AlignHorizontalImage = BetterListViewImageAlignmentHorizontal.Right,
     AlignVertical = TextAlignmentVertical.Bottom,
     Image = imageColumn,
     Width = 64
    });

   // Group 0 collects the image-alignment items and group 1 the text-alignment items; the items
   // below refer to them as Groups[0] and Groups[1].
   listView.Groups.AddRange(
    new BetterListViewGroup() {
     Header = "Image alignment",
     HeaderAlignmentHorizontalImage = BetterListViewImageAlignmentHorizontal.Left,
     Image = imageGroup
    },
    new BetterListViewGroup() {
     Header = "Text alignment",
     HeaderAlignmentHorizontal = TextAlignmentHorizontal.Center,
     Image = imageGroup
    });

   listView.Items.AddRange(
    new BetterListViewItem() {
     Group = listView.Groups[0],
     SubItems = {
      new BetterListViewSubItem() {
       // This sub-item carries only an image, aligned right, with no text.
       AlignHorizontalImage = BetterListViewImageAlignmentHorizontal.Right,
       Image = imageItem
      }
     },
     Text = "Centered"
    },
    new BetterListViewItem("Image before text") {
     Group = listView.Groups[0],
     Image = imageItem
    },
    new BetterListViewItem("Image after text") {
     AlignHorizontalImage = BetterListViewImageAlignmentHorizontal.Left,
     AlignVerticalImage = BetterListViewImageAlignmentVertical.Below,
     Group = listView.Groups[0],
     Image = imageItem
    },
    new BetterListViewItem("Top left") {
     AlignHorizontal = TextAlignmentHorizontal.Left,
     AlignVertical = TextAlignmentVertical.Top,
     Group = listView.Groups[1],
     Image = imageItem
    },
    new BetterListViewItem("Middle center") {
     AlignHorizontal = TextAlignmentHorizontal.Center,
     AlignVertical = TextAlignmentVertical.Middle,
     Group = listView.Groups[1],
     Image = imageItem
    },
    new BetterListViewItem("Bottom Right") {
     AlignHorizontal = TextAlignmentHorizontal.Right,
     AlignVertical = TextAlignmentVertical.Bottom,
     Group = listView.Groups[1],
     Image = imageItem
    });

   // Full-row selection is turned off, and grouping is shown so the two group headers appear.
   listView.FullRowSelect = false;
   listView.ShowGroups    = true;

   listView.EndUpdate();

   SetControls(listView);
  }
 }
}
