/*
 * Builds a sample tab page that shows off accessibility: an embedded icon, a caption, an
 * AccessibleListView and a TreeView that mirrors the list view's accessibility objects. The
 * constructor first lets InitializeComponent create the child controls, then at run time only
 * loads embedded PNG icons, fills the list view and builds the tree from the filled list view's
 * AccessibilityObject. Each feature appears twice, as an icon row in group 0 and as a text row in
 * group 1. Selecting a tree node passes that node's AccessibleObject to the list view's
 * SelectedAccessibleObject.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp {

	// The ToolboxItem attribute prevents the designer from adding the control to the toolbox.
	[ToolboxItem( false )]

	// The SampleContent class represents the control's content placed in the tab of the parent
	// user control.
	internal sealed class AccessibilityContentControl : UserControl {

		/// <summary>
		/// These names must match the manifest resource names exactly; for a wrong name
		/// GetManifestResourceStream returns null and Image.FromStream then throws, so the
		/// constructor fails.
		/// </summary>
		private const String PathIconAccess =
			"ComponentOwl.BetterListView.Samples.CSharp.Samples.AccessibilitySample.Resources.icon-access.png";
		private const String PathIconFeatureReader =
			"ComponentOwl.BetterListView.Samples.CSharp.Samples.AccessibilitySample.Resources.icon-feature-reader.png";
		private const String PathIconFeatureSpeech =
			"ComponentOwl.BetterListView.Samples.CSharp.Samples.AccessibilitySample.Resources.icon-feature-speech.png";
		private const String PathIconFeatureContrast =
			"ComponentOwl.BetterListView.Samples.CSharp.Samples.AccessibilitySample.Resources.icon-feature-contrast.png";
		private const String PathIconFeatureDpi =
			"ComponentOwl.BetterListView.Samples.CSharp.Samples.AccessibilitySample.Resources.icon-feature-dpi.png";
		private const String PathIconFeatureNavigation =
			"ComponentOwl.BetterListView.Samples.CSharp.Samples.AccessibilitySample.Resources.icon-feature-navigation.png";
		private const String PathIconFeatureHit =
			"ComponentOwl.BetterListView.Samples.CSharp.Samples.AccessibilitySample.Resources.icon-feature-hit.png";


		////////////////////
		// PRIVATE FIELDS //
		////////////////////

		// Required designer variable.
		private IContainer components;

		private PictureBox pictureBoxIcon;
		private Label labelDescription;
		/// <summary>
		/// Typed as the concrete AccessibleListView, because the tree view's selection handler sets
		/// its SelectedAccessibleObject.
		/// </summary>
		private AccessibleListView listViewContent;
		private TreeView treeView;


		///////////////
		// PROPERTIES //
		///////////////

		public BetterListView ListView {
			get {
				// Hands out the concrete list view typed as its base BetterListView, so callers
				// need a cast to reach AccessibleListView members.
				return this.listViewContent;
			}
		}


		////////////////////
		// IMPLEMENTATION //
		////////////////////

		// Constructor code.
		public AccessibilityContentControl() {

			// Required to support Windows Forms Designer.
			this.InitializeComponent();

			// This code shouldn't execute at design time.
			if( LicenseManager.UsageMode == LicenseUsageMode.Designtime ) return;

			// Load images.
			Assembly executingAssembly = Assembly.GetExecutingAssembly();

			// Prepare font in specified size.
			Font fontNormal = WinFormsUtils.CreateFont( 9.0F );
			// Bold and italic are built from fontNormal, so all three fonts share its family and
			// 9-point size.
			Font fontNormalBold = new Font( fontNormal, FontStyle.Bold );
			Font fontNormalItalic = new Font( fontNormal, FontStyle.Italic );

			// Initialize other components.
			this.pictureBoxIcon.Image = Image.FromStream( executingAssembly.GetManifestResourceStream( AccessibilityContentControl.PathIconAccess ) );

			this.labelDescription.Font = fontNormalItalic;

			// Initialize Better ListView.
			this.listViewContent.BeginUpdate();

			// Create columns.
			this.listViewContent.Columns.AddRange( new BetterListViewColumnHeader[] {
				new BetterListViewColumnHeader( "Feature", 200 ) { Style = BetterListViewColumnHeaderStyle.Unclickable },
				new BetterListViewColumnHeader( "Description", 320 ) { Style = BetterListViewColumnHeaderStyle.Unclickable },
			} );

			// Create groups.
			this.listViewContent.Groups.AddRange( new String[] {
				"Accessibility Features (Overview)",
				"Accessibility Features (Brief Description)",
			} );

			// Create items.
			this.AddItems( Image.FromStream( executingAssembly.GetManifestResourceStream( AccessibilityContentControl.PathIconFeatureReader ) ),
				"Screen Readers", "Screen readers can read individual elements of Better ListView." );
			// Each call adds one item to group 0 and one to group 1, so after these six calls both
			// groups hold six items in the same order.
			this.AddItems( Image.FromStream( executingAssembly.GetManifestResourceStream( AccessibilityContentControl.PathIconFeatureSpeech ) ),
				"Speech Recognition", "Better ListView can accept commands from Windows Speech tool." );
			this.AddItems( Image.FromStream( executingAssembly.GetManifestResourceStream( AccessibilityContentControl.PathIconFeatureContrast ) ),
				"High Contrast", "Better ListView supports High Contrast Windows theme." );
			this.AddItems( Image.FromStream( executingAssembly.GetManifestResourceStream( AccessibilityContentControl.PathIconFeatureDpi ) ),
				"High DPI Fonts", "Better ListView displays text properly even in 'high DPI' settings." );
			this.AddItems( Image.FromStream( executingAssembly.GetManifestResourceStream( AccessibilityContentControl.PathIconFeatureNavigation ) ),
				"Navigation", "Better ListView allows navigation through its element by assistive technology." );
			this.AddItems( Image.FromStream( executingAssembly.GetManifestResourceStream( AccessibilityContentControl.PathIconFeatureHit ) ),
				"Hit Testing", "Better ListView provides information about its elements to assistive technology at every location." );

			// Fonts are applied here, after AddItems, because the items are only reachable through
			// their groups; group 0 rows get a bold item font.
			BetterListViewItemCollection group0Items = this.listViewContent.Groups[0].Items;

			foreach( BetterListViewItem item in group0Items ) {
				item.Font = fontNormalBold;
			}

			BetterListViewItemCollection group1Items = this.listViewContent.Groups[1].Items;

			foreach( BetterListViewItem item in group1Items ) {
				// Index 1 exists because AddItems always adds a second sub-item; it turns
				// UseItemStyleForSubItems off, which lets the name and the description carry
				// different fonts.
				item.SubItems[0].Font = fontNormalBold;
				item.SubItems[1].Font = fontNormalItalic;
			}

			// Configure Better ListView.
			this.listViewContent.AutoSizeItemsInDetailsView = true;
			this.listViewContent.Font = fontNormal;
			// Long descriptions wrap to at most four lines and are then trimmed at a word
			// boundary, with row heights sized to the text.
			this.listViewContent.LayoutItemsDetailsColumns.MaximumTextLines = 4;
			this.listViewContent.LayoutItemsDetailsColumns.DefaultTextTrimming = TextTrimming.EllipsisWord;
			this.listViewContent.ShowGroups = true;
			this.listViewContent.ShowItemExpandButtons = false;
			this.listViewContent.ShowToolTips = true;

			// End with Better ListView.
			this.listViewContent.EndUpdate();

			// Initialize Tree View.
			this.treeView.BeginUpdate();
			// The tree is read once, after the list view has been filled and EndUpdate called;
			// nothing shown rebuilds it later, so later list changes won't appear in the tree.
			this.PopulateTree();
			this.treeView.Font = fontNormal;
			// Keeps the selected node highlighted while focus is in the list view, so the node
			// that drives the list view's selection stays visible.
			this.treeView.HideSelection = false;
			this.treeView.AfterSelect += this.TreeViewAfterSelect;
			this.treeView.EndUpdate();
		}

		// This private void recursively adds nodes to the specified node according to the given
		// accessible objects' hierarchy.
		private static void PopulateTree( TreeNode node, Int32 level ) {
			// The Tag always holds an AccessibleObject because every node comes from CreateNode;
			// any other Tag would make this cast throw.
			AccessibleObject accessObject = ( AccessibleObject )node.Tag;

			Int32 childCount = accessObject.GetChildCount();

			for( Int32 n = 0; n < childCount; ++n ) {
				AccessibleObject accessChild = accessObject.GetChild( n );
				TreeNode nodeChild = AccessibilityContentControl.CreateNode( accessChild );

				// Depth first: a child's whole subtree is built before the child is attached to
				// its parent.
				PopulateTree( nodeChild, level + 1 );
				node.Nodes.Add( nodeChild );
			}

			// Only the root (level 0) is expanded, so the tree opens showing the list view's
			// direct children with every deeper branch closed.
			if( level == 0 ) {
				node.Expand();
			} else {
				node.Collapse();
			}
		}

		// This private void creates a tree node for the specified accessible object.
		private static TreeNode CreateNode( AccessibleObject accessibleObject ) {
			// The Tag keeps the accessible object so both the recursive fill and the selection
			// handler can get it back from the node.
			TreeNode node = new TreeNode( accessibleObject.Name );

			node.Tag = accessibleObject;

			return node;
		}

		// This method handles the tree view's selection events and notifies the Better ListView
		// about the change.
		private void TreeViewAfterSelect( Object sender, TreeViewEventArgs e )
			=> this.listViewContent.SelectedAccessibleObject = e.Node != null ? ( AccessibleObject )e.Node.Tag : null;

		/// <summary>
		/// Items are never added to the list view's Items here; assigning Group is what places
		/// them, and the constructor reaches them later through Groups[n].Items.
		/// </summary>
		private void AddItems( Image image, String text, String description ) {
			BetterListViewItem item;

			// Add an item to the group that will be used when features are overviewed.
			item = new BetterListViewItem();
			item.SubItems[0].AlignHorizontal = TextAlignmentHorizontal.Center;
			item.SubItems[0].Text = text;
			// The overview row shows only the name and icon, so the description is offered as a
			// tooltip on the name.
			item.SubItems[0].ToolTips.Add( description );
			item.SubItems.Add( new BetterListViewSubItem() { Image = image } );
			item.Group = this.listViewContent.Groups[0];
			// Turned off so sub-items keep their own styles, such as the fonts the constructor
			// sets per sub-item.
			item.UseItemStyleForSubItems = false;

			// Add an item to the group that will be used when features are briefly described.
			item = new BetterListViewItem();
			item.SubItems[0].AlignHorizontal = TextAlignmentHorizontal.Center;
			item.SubItems[0].Text = text;
			// The brief-description row puts the text of the description in the second column
			// instead of the icon.
			item.SubItems.Add( new BetterListViewSubItem( description ) );
			item.Group = this.listViewContent.Groups[1];
			item.UseItemStyleForSubItems = false;
		}

		// This private function populates the Tree View.
		private void PopulateTree() {
			// This nests inside the constructor's BeginUpdate/EndUpdate pair; clearing first means
			// a repeated call replaces the tree instead of adding a second root.
			this.treeView.BeginUpdate();

			// Get rid of existing nodes.
			this.treeView.Nodes.Clear();

			// Add root node.
			TreeNode node = AccessibilityContentControl.CreateNode( this.listViewContent.AccessibilityObject );
			// The root is passed level 0, so it is the only node PopulateTree expands.
			AccessibilityContentControl.PopulateTree( node, 0 );
			this.treeView.Nodes.Add( node );

			this.treeView.EndUpdate();
		}


		////////////////////////////
		// AUTOMATICALLY GENERATED //
		////////////////////////////

		// Clean up any resources being used.
		protected override void Dispose( Boolean disposing ) {
			if( disposing && ( this.components != null ) ) {
				this.components.Dispose();
			}
			base.Dispose( disposing );
		}

		// Required method for Designer support - do not modify
		// the contents of this method with the code editor.
		private void InitializeComponent() {
			this.pictureBoxIcon = new System.Windows.Forms.PictureBox();
			this.labelDescription = new System.Windows.Forms.Label();
			this.listViewContent = new ComponentOwl.BetterListView.Samples.CSharp.AccessibleListView();
			this.treeView = new System.Windows.Forms.TreeView();
			( ( System.ComponentModel.ISupportInitialize )( this.pictureBoxIcon ) ).BeginInit();
			( ( System.ComponentModel.ISupportInitialize )( this.listViewContent ) ).BeginInit();
			this.SuspendLayout();
			// 
			// pictureBoxIcon
			// 
			this.pictureBoxIcon.Location = new System.Drawing.Point( 0, 0 );
			this.pictureBoxIcon.Name = "pictureBoxIcon";
			this.pictureBoxIcon.Size = new System.Drawing.Size( 48, 48 );
			this.pictureBoxIcon.TabIndex = 2;
			this.pictureBoxIcon.TabStop = false;
			// 
			// labelDescription
			// 
			this.labelDescription.Location = new System.Drawing.Point( 56, 0 );
			this.labelDescription.Name = "labelDescription";
			this.labelDescription.Size = new System.Drawing.Size( 464, 48 );
			this.labelDescription.TabIndex = 3;
			this.labelDescription.Text = "Better ListView conforms to\r\nMicrosoft Windows accessibility standards.\r\n";
			this.labelDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// listViewContent
			// 
			this.listViewContent.Anchor = ( ( System.Windows.Forms.AnchorStyles )( ( ( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom )
						| System.Windows.Forms.AnchorStyles.Left )
						| System.Windows.Forms.AnchorStyles.Right ) ) );
			this.listViewContent.Location = new System.Drawing.Point( 0, 56 );
			this.listViewContent.Name = "listViewContent";
			this.listViewContent.OptimizedInvalidation = false;
			this.listViewContent.Size = new System.Drawing.Size( 256, 256 );
			this.listViewContent.TabIndex = 4;
			// 
			// treeView
			// 
			this.treeView.Anchor = ( ( System.Windows.Forms.AnchorStyles )( ( ( System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom )
						| System.Windows.Forms.AnchorStyles.Right ) ) );
			this.treeView.Location = new System.Drawing.Point( 264, 56 );
			this.treeView.Name = "treeView";
			this.treeView.Size = new System.Drawing.Size( 256, 256 );
			this.treeView.TabIndex = 5;
			// 
			// AccessibilityContentControl
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF( 96F, 96F );
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.Controls.Add( this.treeView );
			this.Controls.Add( this.listViewContent );
			this.Controls.Add( this.labelDescription );
			this.Controls.Add( this.pictureBoxIcon );
			this.Name = "AccessibilityContentControl";
			this.Size = new System.Drawing.Size( 520, 312 );
			( ( System.ComponentModel.ISupportInitialize )( this.pictureBoxIcon ) ).EndInit();
			( ( System.ComponentModel.ISupportInitialize )( this.listViewContent ) ).EndInit();
			this.ResumeLayout( false );

		}

	}

}
