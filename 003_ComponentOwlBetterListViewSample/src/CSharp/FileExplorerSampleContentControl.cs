/*
 * Builds a two-pane file browser: a folder list on the left and a file list on the right, plus two
 * radio buttons that switch the file list between Details and List views. A directory change in
 * the folder pane refills the file pane through RefreshFileList. A directory change raised by the
 * file pane is passed back to the folder pane, which selects and expands the matching folder. The
 * folder and file icons are loaded once from embedded resources in the constructor, shared by
 * every item, and disposed with the control.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Security;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
	[
	ToolboxItem(false)
	]
	sealed internal class FileExplorerSampleContentControl : UserControl
	{
		#region Constants
		/// <summary>
		/// Must match the manifest resource names exactly, otherwise no stream is found and loading
		/// the icons in the constructor fails.
		/// </summary>
		const string PathIconFolder = "ComponentOwl.BetterListView.Samples.CSharp.Samples.FileExplorerSample.Resources.icon-folder.png";
		const string PathIconFile = "ComponentOwl.BetterListView.Samples.CSharp.Samples.FileExplorerSample.Resources.icon-file.png";
		#endregion
		
		#region Properties
		public BetterListView ListView
		{
			get
			{
				return this.fileListView;
			}
		}

		/// <summary>
		/// Both icons stay null in design mode, because the constructor returns before loading
		/// them.
		/// </summary>
		readonly Image iconFolder;
		readonly Image iconFile;
		#endregion

		#region Construction
		/// <summary>
		/// InitializeComponent must run first because every later step uses the child controls it
		/// creates. At design time the constructor stops before touching resources, events or the
		/// file system.
		/// </summary>
		public FileExplorerSampleContentControl()
		{
			this.InitializeComponent();

			// Let's just leave here in design mode
			if(LicenseManager.UsageMode == LicenseUsageMode.Designtime)
			{
				return;
			}

			// Load icons
			this.iconFolder = Image.FromStream(Assembly.GetAssembly(this.GetType()).GetManifestResourceStream(PathIconFolder));
			this.iconFile = Image.FromStream(Assembly.GetAssembly(this.GetType()).GetManifestResourceStream(PathIconFile));

			// Expand the root and attach events
			this.folderListView.Items[0].IsExpanded = true;
			this.folderListView.DirectoryChanged += this.FolderListViewOnDirectoryChanged;
			this.fileListView.DirectoryChanged += this.FileListViewOnDirectoryChanged;
			
			// Set the inital state of the file list view
			this.radioButtonViewDetails.Checked = true;
			// The view switch and the first fill happen inside one update batch.
			this.fileListView.BeginUpdate();
			this.UpdateFileListView();
			this.RefreshFileList(this.folderListView.SelectedDirectory);
			this.fileListView.EndUpdate();
		}
		#endregion

		#region Event handlers
		void FolderListViewOnDirectoryChanged(string path)
		{
			this.RefreshFileList(path);
		}
		
		/// <summary>
		/// Keeps the folder pane in step with navigation done in the file pane. The expansion is
		/// skipped when no folder item matches the new path.
		/// </summary>
		void FileListViewOnDirectoryChanged(string path)
		{
			this.folderListView.BeginUpdate();
			this.folderListView.SelectedDirectory = path;
			var folder = this.folderListView.SelectedFolderListViewItem;
			if (folder != null)
			{
				folder.IsExpanded = true;
			}
			this.folderListView.EndUpdate();
		}
		
		void RadioButtonViewDetailsOnClick(object sender, EventArgs e)
		{
			this.UpdateFileListView();
		}
		
		void RadioButtonViewListOnClick(object sender, EventArgs e)
		{
			this.UpdateFileListView();
		}

		void UpdateFileListView()
		{
			// The view is derived from the Details button alone: when it is unchecked, List is
			// used, so both click handlers can share this method.
			this.fileListView.View = this.radioButtonViewDetails.Checked ? BetterListViewView.Details : BetterListViewView.List;
		}
		#endregion

		#region Methods
		/// <summary>
		/// Clears the file pane and refills it with directories first, then files, so folders are
		/// added above files. A directory that cannot be read gives empty arrays instead of an
		/// exception. A file whose FileInfo cannot be created is skipped.
		/// </summary>
		void RefreshFileList(string path)
		{
			this.fileListView.BeginUpdate();
			this.fileListView.Items.Clear();

			// Add directories
			string[] pathDirectories;
			try
			{
				pathDirectories = Directory.GetDirectories(path);
			}
			catch (IOException)
			{
				pathDirectories = new string[0];
			}
			catch (UnauthorizedAccessException)
			{
				pathDirectories = new string[0];
			}

			foreach (string pathDirectory in pathDirectories)
			{
				// The true flag marks directory items and the false flag below marks file items.
				// The extension column of a folder is usually empty, but a name such as
				// "backup.old" gives ".old".
				var item = new FileListViewItem(this.iconFolder, Path.GetFileName(pathDirectory), pathDirectory, true);
				item.SubItems.Add(
					new BetterListViewSubItem
					{
						Text = Path.GetExtension(pathDirectory)
					});
				this.fileListView.Items.Add(item);
			}

			// Add files
			string[] pathFiles;
			try
			{
				pathFiles = Directory.GetFiles(path);
			}
			catch (IOException)
			{
				pathFiles = new string[0];
			}
			catch (UnauthorizedAccessException)
			{
				pathFiles = new string[0];
			}

			foreach (string pathFile in pathFiles)
			{
				FileInfo fileInfo;
				try
				{
					fileInfo = new FileInfo(pathFile);
				}
				catch(SecurityException)
				{
					// Just skip this file
					continue;
				}
				catch(UnauthorizedAccessException)
				{
					// Just skip this file
					continue;
				}
				
				var item = new FileListViewItem(this.iconFile, fileInfo.Name, pathFile, false);
				item.SubItems.Add(
					new BetterListViewSubItem
					{
						Text = fileInfo.Extension
					});
				// Key keeps the raw byte count beside the formatted size text.
				item.SubItems.Add(
					new BetterListViewSubItem
					{
						AlignHorizontal = TextAlignmentHorizontal.Right,
						Key = fileInfo.Length,
						Text = IOUtils.GetSizeString(fileInfo.Length)
					});
				// Key keeps the full creation time, while Text shows only the short date.
				item.SubItems.Add(
					new BetterListViewSubItem
					{
						AlignHorizontal = TextAlignmentHorizontal.Right,
						Key = fileInfo.CreationTime,
						Text = fileInfo.CreationTime.ToShortDateString()
					});
				this.fileListView.Items.Add(item);
			}

			this.fileListView.EndUpdate();
		}
		#endregion

		#region Base class overrides
		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			// One null check covers both icons because the constructor sets them together.
			if (disposing && this.iconFolder != null)
			{
				this.iconFolder.Dispose();
				this.iconFile.Dispose();
			}
			base.Dispose(disposing);
		}
		#endregion

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			var resources = new System.ComponentModel.ComponentResourceManager(typeof(FileExplorerSampleContentControl));
			this.folderListView = new FolderListView();
			this.label1 = new Label();
			this.label2 = new Label();
			this.fileListView = new FileListView();
			this.radioButtonViewList = new RadioButton();
			this.radioButtonViewDetails = new RadioButton();
			this.toolTip = new ToolTip(this.components);
			((System.ComponentModel.ISupportInitialize) (this.folderListView)).BeginInit();
			((System.ComponentModel.ISupportInitialize) (this.fileListView)).BeginInit();
			this.SuspendLayout();
			// 
			// folderListView
			// 
			this.folderListView.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left)));
			this.folderListView.AutoSizeItemsInDetailsView = true;
			this.folderListView.Location = new Point(8, 48);
			this.folderListView.Name = "folderListView";
			this.folderListView.SelectedDirectory = null;
			this.folderListView.Size = new Size(256, 464);
			this.folderListView.TabIndex = 0;
			// 
			// label1
			// 
			this.label1.Location = new Point(8, 8);
			this.label1.Name = "label1";
			this.label1.Size = new Size(256, 32);
			this.label1.TabIndex = 1;
			this.label1.Text = "FolderListView as BetterListView";
			this.label1.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// label2
			// 
			this.label2.Location = new Point(272, 8);
			this.label2.Name = "label2";
			this.label2.Size = new Size(224, 32);
			this.label2.TabIndex = 2;
			this.label2.Text = "FileListView as BetterListView";
			this.label2.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// fileListView
			// 
			this.fileListView.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right)));
			this.fileListView.Location = new Point(272, 48);
			this.fileListView.Name = "fileListView";
			this.fileListView.Size = new Size(480, 464);
			this.fileListView.TabIndex = 3;
			// 
			// radioButtonViewList
			// 
			this.radioButtonViewList.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
			this.radioButtonViewList.Appearance = Appearance.Button;
			this.radioButtonViewList.Image = (Image) (resources.GetObject("radioButtonViewList.Image"));
			this.radioButtonViewList.Location = new Point(720, 8);
			this.radioButtonViewList.Name = "radioButtonViewList";
			this.radioButtonViewList.Size = new Size(32, 32);
			this.radioButtonViewList.TabIndex = 7;
			this.radioButtonViewList.TabStop = true;
			this.toolTip.SetToolTip(this.radioButtonViewList, "List view");
			this.radioButtonViewList.UseVisualStyleBackColor = true;
			this.radioButtonViewList.Click += this.RadioButtonViewListOnClick;
			// 
			// radioButtonViewDetails
			// 
			this.radioButtonViewDetails.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
			this.radioButtonViewDetails.Appearance = Appearance.Button;
			this.radioButtonViewDetails.Image = (Image)(resources.GetObject("radioButtonViewDetails.Image"));
			this.radioButtonViewDetails.Location = new Point(680, 8);
			this.radioButtonViewDetails.Name = "radioButtonViewDetails";
			this.radioButtonViewDetails.Size = new Size(32, 32);
			this.radioButtonViewDetails.TabIndex = 6;
			this.radioButtonViewDetails.TabStop = true;
			this.toolTip.SetToolTip(this.radioButtonViewDetails, "Detailed view");
			this.radioButtonViewDetails.UseVisualStyleBackColor = true;
			this.radioButtonViewDetails.Click += this.RadioButtonViewDetailsOnClick;
			// 
			// FileExplorerSampleContentControl
			// 
			this.AutoScaleDimensions = new SizeF(96F, 96F);
			this.AutoScaleMode = AutoScaleMode.Dpi;
			this.Controls.Add(this.radioButtonViewList);
			this.Controls.Add(this.radioButtonViewDetails);
			this.Controls.Add(this.fileListView);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.folderListView);
			this.Name = "FileExplorerSampleContentControl";
			this.Size = new Size(760, 520);
			((System.ComponentModel.ISupportInitialize) (this.folderListView)).EndInit();
			((System.ComponentModel.ISupportInitialize) (this.fileListView)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion

		#region Private fields
		IContainer components;
		FolderListView folderListView;
		Label label1;
		Label label2;
		FileListView fileListView;
		RadioButton radioButtonViewList;
		RadioButton radioButtonViewDetails;
		ToolTip toolTip;
		#endregion
	}
}
