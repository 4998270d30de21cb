using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
	/// <summary>
	/// This sample demonstrates how to drag and drop items between different ListView controls.
	/// </summary>
	[ToolboxItem(false)]
	internal sealed partial class DragDropContentControl : UserControl
	{
		private const string PathResourcesBase = "ComponentOwl.BetterListView.Samples.CSharp.Samples.DragDropSample.Resources.";
		private readonly Image imageDocumentNew;
		private int itemNumber;

		/// <summary>
		/// Gets the ListView control with customizable settings.
		/// </summary>
		public BetterListView ListView
		{
			get { return this.listViewCustom; }
		}

		#region Constructors
		/// <summary>
		/// Initializes a new instance of the DragDropContentControl class.
		/// </summary>
		public DragDropContentControl()
		{
			InitializeComponent();

			var assembly = Assembly.GetExecutingAssembly();
			// GetManifestResourceStream returns null for a name that is not in the assembly, so
			// every resource name must match the base path plus file name exactly.
			this.imageDocumentNew = Image.FromStream(assembly.GetManifestResourceStream(PathResourcesBase + "DocumentNew.png"));

			// Load images for buttons
			this.panelCreateItem.BackgroundImage = Image.FromStream(assembly.GetManifestResourceStream(PathResourcesBase + "ItemCreate.png"));
			this.panelCreateItem.BackgroundImageLayout = ImageLayout.Center;
			this.panelDeleteItem.BackgroundImage = Image.FromStream(assembly.GetManifestResourceStream(PathResourcesBase + "ItemDelete.png"));
			this.panelDeleteItem.BackgroundImageLayout = ImageLayout.Center;

			// Set initial properties
			this.listViewPredefined.BeginUpdate();
			// Both lists stay in update mode while their properties and items are set, and redraw
			// once at EndUpdate.
			this.listViewCustom.BeginUpdate();
			this.listViewPredefined.AutoSizeItemsInDetailsView = true;
			this.listViewPredefined.AllowedDragEffects = DragDropEffects.Copy | DragDropEffects.Move | DragDropEffects.Link | DragDropEffects.Scroll;
			this.listViewPredefined.AllowDrag = true;
			this.listViewPredefined.AllowDrop = true;
			this.listViewPredefined.Font = WinFormsUtils.CreateFont(); // Use default System font
			this.listViewPredefined.FullRowSelect = true;
			this.listViewPredefined.HideSelection = false;
			this.listViewPredefined.ItemReorderMode = BetterListViewItemReorderMode.BetweenItems; // Enable item reordering on this control - allows to reorder items by dragging them within the control.
			this.listViewPredefined.View = BetterListViewView.Details;
			this.listViewCustom.AutoSizeItemsInDetailsView = true;
			this.listViewCustom.Font = WinFormsUtils.CreateFont(); // Use default System font
			this.listViewCustom.FullRowSelect = true;
			this.listViewCustom.HideSelection = false;
			this.listViewCustom.View = BetterListViewView.Details;
			this.listViewPredefined.Items.Add(Image.FromStream(assembly.GetManifestResourceStream(PathResourcesBase + "1.png")), "Train");
			this.listViewPredefined.Items.Add(Image.FromStream(assembly.GetManifestResourceStream(PathResourcesBase + "2.png")), "Sailboat");
			this.listViewPredefined.Items.Add(Image.FromStream(assembly.GetManifestResourceStream(PathResourcesBase + "3.png")), "Helicopter");
			this.listViewPredefined.Items.Add(Image.FromStream(assembly.GetManifestResourceStream(PathResourcesBase + "4.png")), "Sports Car");
			this.listViewCustom.Items.Add(Image.FromStream(assembly.GetManifestResourceStream(PathResourcesBase + "5.png")), "Red");
			this.listViewCustom.Items.Add(Image.FromStream(assembly.GetManifestResourceStream(PathResourcesBase + "6.png")), "Green");
			this.listViewCustom.Items.Add(Image.FromStream(assembly.GetManifestResourceStream(PathResourcesBase + "7.png")), "Blue");
			this.listViewCustom.Items.Add(Image.FromStream(assembly.GetManifestResourceStream(PathResourcesBase + "8.png")), "Black");
			this.listViewPredefined.EndUpdate();
			this.listViewCustom.EndUpdate();
			this.listViewPredefined.DragDropEffectSetting += BetterListViewDragDropEffectSetting;
			this.listViewCustom.DragDropEffectSetting += BetterListViewDragDropEffectSetting;
			this.listViewPredefined.ItemDrop += BetterListViewItemDrop;
			this.listViewCustom.ItemDrop += BetterListViewItemDrop;
			this.listViewPredefined.DragDrop += BetterListViewDragDrop; // Needed when dropping items on the Better ListView not on a specific item
			this.listViewCustom.DragDrop += BetterListViewDragDrop; // Needed when dropping items on the Better ListView not on a specific item
		}
		#endregion

		#region Event Handlers
		private void BetterListViewDragDropEffectSetting(object obj, BetterListViewDragDropEffectSettingEventArgs eventArgs)
		{
			// Reordering within a list keeps the effect the control chose, so modifier keys never
			// turn a reorder into a copy or link. Only drags between controls get their effect set
			// here.
			if (eventArgs.IsItemReorder) return;
			Keys modifier = ModifierKeys;
			// Ctrl is checked first, so Ctrl+Alt gives Copy, not Link. ModifierKeys is read on
			// each event, so the effect follows the keys pressed during the drag.
			if ((modifier & Keys.Control) == Keys.Control)
			{
				// Copy effect between ListViews
				eventArgs.Effect = DragDropEffects.Copy;
			}
			else if ((modifier & Keys.Alt) == Keys.Alt)
			{
				// Create shortcut
				eventArgs.Effect = DragDropEffects.Link;
			}
			else
			{
				// Default to Move effect between ListViews
				eventArgs.Effect = DragDropEffects.Move;
			}
		}

		/// <summary>
		/// The ItemDrop event handler.
		/// </summary>
		/// <param name="obj">Event sender - BetterListView.</param>
		/// <param name="eventArgs">Event data.</param>
		private void BetterListViewItemDrop(object obj, BetterListViewItemDropEventArgs eventArgs)
		{
			this.DropItem((BetterListView)obj, eventArgs);
		}

		/// <summary>
		/// The DragDrop event handler.
		/// This event handler accepts content when the user drops items on the BetterListView control and not directly on one of the items inside the control.
		/// </summary>
		/// <param name="obj">Event sender - BetterListView.</param>
		/// <param name="eventArgs">Event data.</param>
		private void BetterListViewDragDrop(object obj, DragEventArgs eventArgs)
		{
			var listViewTarget = (BetterListView)obj;
			// Drops onto an item are handled by ItemDrop. This handler takes only drops on an
			// empty list, or where no insertion mark shows, and only when the hit test finds no
			// element under the cursor.
			if (listViewTarget.Items.Count == 0 || listViewTarget.ItemDropDisplayExternal != BetterListViewDragDropDisplay.InsertionMark)
			{
				BetterListViewHitTestInfo hit = listViewTarget.HitTest();
				if (hit.Locations == BetterListViewHitTestLocations.Nowhere) this.DropItem(listViewTarget, eventArgs);
			}
		}

		private void PanelCreateItemMouseMove(object obj, MouseEventArgs eventArgs)
		{
			if (eventArgs.Button == MouseButtons.Left)
			{
				// The counter advances on every drag start, even if the drag is cancelled, so item
				// numbers can skip. The first item is "New Item 0".
				var newItem = new BetterListViewItem(this.imageDocumentNew, string.Format("New Item {0}", this.itemNumber));
				this.itemNumber++;
				this.DoDragDrop(newItem, DragDropEffects.Move);
			}
		}

		private void PanelDeleteItemDragEnter(object obj, DragEventArgs eventArgs)
		{
			// Any dragged data is accepted with Move. The drop handler decides whether anything is
			// deleted.
			eventArgs.Effect = DragDropEffects.Move;
		}

		private void PanelDeleteItemDragDrop(object obj, DragEventArgs eventArgs)
		{
			// Only item drags from a list view delete anything. A new item dragged from the create
			// panel is simply discarded.
			if (eventArgs.Data.GetDataPresent(typeof(BetterListViewItemDragData)))
			{
				var dragData = (BetterListViewItemDragData)eventArgs.Data.GetData(typeof(BetterListViewItemDragData));
				var sourceListView = this.GetSourceListView(dragData.DragSourceName);
				// Drag data whose source ID differs from this control's ID is ignored, even when
				// the control name matches. This removes the source list's current selection.
				if (!dragData.DragSourceID.Equals(sourceListView.DragSourceID, StringComparison.Ordinal)) return;
				sourceListView.Items.RemoveRange(sourceListView.SelectedItems); // Remove selected items from the source list view
			}
		}
		#endregion

		#region Helpers
		/// <summary>
		/// Drops the dragged BetterListView items on the drop target BetterListView control.
		/// </summary>
		/// <param name="listViewTarget">Target BetterListView control where to drop items.</param>
		/// <param name="eventArgs">Drag event data.</param>
		private void DropItem(BetterListView listViewTarget, DragEventArgs eventArgs)
		{
			if (eventArgs.Data.GetDataPresent(typeof(BetterListViewItemDragData)))
			{
				// BetterListView items drag-and-drop
				var dragData = (BetterListViewItemDragData)eventArgs.Data.GetData(typeof(BetterListViewItemDragData));
				var sourceListView = this.GetSourceListView(dragData.DragSourceName);
				// Drops back onto the source control are refused, because the list handled here
				// cannot take items from itself.
				if (sourceListView.Name.Equals(listViewTarget.Name, StringComparison.Ordinal))
				{
					MessageBox.Show("Item dropped from the same control. You can use item reordering for this.");
					return;
				}
				var itemsDropped = new List<BetterListViewItem>();
				switch (eventArgs.Effect)
				{
					case DragDropEffects.Move:
						// A matching name alone is not enough: items dragged from a same-named
						// control on another form cannot be removed from their source, so the move
						// is refused.
						if (!dragData.DragSourceID.Equals(sourceListView.DragSourceID, StringComparison.Ordinal))
						{
							MessageBox.Show("Cannot move items from control on another form.", "Move Items", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
							return;
						}

						// The source items are removed and clones are inserted, so no item object
						// belongs to both lists.
						sourceListView.Items.RemoveRange(dragData.Items); // Remove dragged items from the source list view
						itemsDropped.AddRange(dragData.Items.CloneToArray()); // Add cloned items to the list of items to insert into the target list view
						break;
					case DragDropEffects.Copy:
						itemsDropped.AddRange(dragData.Items.CloneToArray()); // Add cloned items to the list of items to insert into the target list view
						break;
					case DragDropEffects.Link:
						// Change dropped dragged items to underlined fonts in order to show that the items are links
						foreach (BetterListViewItem item in dragData.Items)
						{
							// A link copy keeps only the image and text, with the font underlined.
							// Other item properties are not carried over.
							var itemClone = new BetterListViewItem(item.Image, item.Text) { Font = new Font(item.Font, FontStyle.Underline) };
							itemsDropped.Add(itemClone);
						}

						break;
				}

				var eventArgsItemDrop = eventArgs as BetterListViewItemDropEventArgs;
				if (eventArgsItemDrop != null && eventArgsItemDrop.Item != null)
				{
					// Item dropped on a specific position in a specific BetterListViewItem - either directly on BetterListViewItem or BetterListViewItem.ItemDropPart
					var itemDropIndexFinal = eventArgsItemDrop.ItemDropPart == BetterListViewDropPart.Before ? eventArgsItemDrop.Item.Index : eventArgsItemDrop.Item.Index + 1;
					listViewTarget.Items.InsertRange(itemDropIndexFinal, itemsDropped); // Insert the items in the target list view
				}
				else
				{
					// Item dropped generally on BetterListView but not not on a specific BetterListViewItem - when dragging over the empty space after all
					listViewTarget.Items.AddRange(itemsDropped); // Insert the items in the target list view
				}
			}

			// This check is separate from the one above. A single new item from the create panel
			// is inserted as the same object, not a clone.
			if (eventArgs.Data.GetDataPresent(typeof(BetterListViewItem)))
			{
				// Single BetterListViewItem drag-and-drop
				var item = (BetterListViewItem)eventArgs.Data.GetData(typeof(BetterListViewItem));
				var eventArgsItemDrop = eventArgs as BetterListViewItemDropEventArgs;
				if (eventArgsItemDrop != null && eventArgsItemDrop.Item != null)
				{
					// Item dropped on a specific position in a specific BetterListViewItem - either directly on BetterListViewItem or BetterListViewItem.ItemDropPart
					var itemDropIndexFinal = eventArgsItemDrop.ItemDropPart == BetterListViewDropPart.Before ? eventArgsItemDrop.Item.Index : eventArgsItemDrop.Item.Index + 1;
					listViewTarget.Items.Insert(itemDropIndexFinal, item);
				}
				else
				{
					// Item dropped generally on BetterListView but not not on a specific BetterListViewItem
					listViewTarget.Items.Add(item);
				}
			}
		}

		private BetterListView GetSourceListView(string name)
		{
			BetterListView listView = null;
			if (name.Equals(this.listViewPredefined.Name, StringComparison.Ordinal))
			{
				listView = this.listViewPredefined;
			}
			else if (name.Equals(this.listViewCustom.Name, StringComparison.Ordinal))
			{
				listView = this.listViewCustom;
			}
			else
			{
				// Only the two list views on this control are valid sources. Drag data naming any
				// other control throws here.
				throw new ApplicationException(string.Format("Unknown drag data source: '{0}'.", name)); // Should not happen
			}

			return listView;
		}
		#endregion
	}
}
