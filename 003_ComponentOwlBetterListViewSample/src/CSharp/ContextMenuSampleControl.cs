/*
 * Sets up a Details-view list view with one column, one group and one item, and attaches four
 * context menu strips: a default one on the control and separate ones for columns, items and
 * groups. Each strip gets two entries with an icon loaded from an embedded PNG resource. The list
 * view and a ContextMenuOptionsControl built around it are then handed to SetControls.
 */
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using ComponentOwl.BetterListView;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp {
 // Some of the content in this sample is dependent on resource files.

 [ToolboxItem(false)]
 [SampleControl("Context Menus", "Main features",
  "How to display context menus on every part of the control.")]
 internal sealed class ContextMenuSampleControl : SampleControl {
  /// <summary>
  /// Manifest resource names of the four icons, one per context menu strip; a name that matches no
  /// embedded resource makes GetManifestResourceStream return null.
  /// </summary>
  private const string PathIconCommon       = @"ComponentOwl.BetterListView.Samples.CSharp.Samples.ContextMenuSample.Resources.icon-common.png";
  private const string PathIconItem         = @"ComponentOwl.BetterListView.Samples.CSharp.Samples.ContextMenuSample.Resources.icon-item.png";
  private const string PathIconColumnHeader = @"ComponentOwl.BetterListView.Samples.CSharp.Samples.ContextMenuSample.Resources.icon-column-header.png";
  private const string PathIconGroup        = @"ComponentOwl.BetterListView.Samples.CSharp.Samples.ContextMenuSample.Resources.icon-group.png";
  //--------------------------------------
  public ContextMenuSampleControl():base(512, 256, false) {
   Assembly thisAssembly = Assembly.GetExecutingAssembly();
   Image iconCommon      = Image.FromStream(thisAssembly.GetManifestResourceStream(ContextMenuSampleControl.PathIconCommon));
   Image iconItem        = Image.FromStream(thisAssembly.GetManifestResourceStream(ContextMenuSampleControl.PathIconItem));
   Image iconColumnHeader= Image.FromStream(thisAssembly.GetManifestResourceStream(ContextMenuSampleControl.PathIconColumnHeader));
   Image iconGroup       = Image.FromStream(thisAssembly.GetManifestResourceStream(ContextMenuSampleControl.PathIconGroup));

   BetterListView listView = new BetterListView();
   listView.BeginUpdate();

   listView.Font = WinFormsUtils.CreateFont();

   listView.View = BetterListViewView.Details;
   listView.Columns.Add("Column Header with Context Menu", 256);
   listView.Groups.Add("Group with Context Menu");
   listView.Items.Add("Item with Context Menu");
   // Index 0 is valid here because exactly one group and one item were added just above, and the
   // item joins the group only after both exist.
   listView.Items[0].Group = listView.Groups[0];
   listView.ShowGroups     = true;

   // A default context menu strip is used when there is no context menu specified for a
   // specific control element.

   ContextMenuStrip strip1   = new ContextMenuStrip();
   strip1.Items.Add("Common Menu 1", iconCommon);
   strip1.Items.Add("Common Menu 2", iconCommon);
   listView.ContextMenuStrip = strip1;

   // Element-specific strips: column headers, items and groups each get their own strip, and each
   // strip reuses one Image instance for both of its entries.
   ContextMenuStrip strip2   = new ContextMenuStrip();
   strip2.Items.Add("Column Menu 1", iconColumnHeader);
   strip2.Items.Add("Column Menu 2", iconColumnHeader);
   listView.ContextMenuStripColumns = strip2;

   ContextMenuStrip strip3 = new ContextMenuStrip();
   strip3.Items.Add("Item Menu 1", iconItem);
   strip3.Items.Add("Item Menu 2", iconItem);
   listView.ContextMenuStripItems = strip3;

   ContextMenuStrip strip4   = new ContextMenuStrip();
   strip4.Items.Add("Group Menu 1", iconGroup);
   strip4.Items.Add("Group Menu 2", iconGroup);
   listView.ContextMenuStripGroups = strip4;

   listView.EndUpdate();

   // The options control is constructed with this same list view instance.
   SetControls(listView, null, new ContextMenuOptionsControl(listView));
  }
 }
}
