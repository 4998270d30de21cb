/*
 * Builds a file explorer sample. FileListView is a details-mode list with four clickable,
 * changeable columns; it raises DirectoryChanged with a folder's path when a folder item is
 * double-clicked. FileListViewItem carries each entry's path and folder flag, and
 * FileListViewItemComparer uses that flag to keep folders ahead of files. IOUtils supplies size
 * formatting and path normalization helpers.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using ComponentOwl.BetterListView;
using ComponentOwl.BetterListView.Samples;
using ComponentOwl.Samples;

namespace ComponentOwl.BetterListView.Samples.CSharp
{
	// BEGIN-SNIPPET: CS_FILE_EXPLORER_COMP
	[ToolboxItem(false)]
	[SampleControl("File Explorer", "Use cases", "Using Better ListView to create navigator pane and an explorer pane to create a Windows Explorer-like application.", SampleOptions.Recommended)]
	internal sealed class FileExplorerSampleControl : SampleControl
	{
		public FileExplorerSampleControl() : base(720, 512, false)
		{
			FileExplorerSampleContentControl explorerPane = new FileExplorerSampleContentControl();
			this.SetControls(explorerPane.ListView, explorerPane, null);
		}
	}

	internal static class IOUtils
	{
		/// <summary>
		/// Picks the largest unit the size reaches, divides by it, and always prints two decimals;
		/// for example 1536 becomes 1.5 KB, shown as "1.50 KB" in an invariant-style culture.
		/// </summary>
		public static string GetSizeString(long size)
		{
			long power = 1; string suffix = "";

			if (size < 1024)			{ power = 1;               suffix = "B";  }
			else if (size < 1048576)	{ power = 1024;            suffix = "KB"; }
			else if (size < 1073741824) { power = 1048576;         suffix = "MB"; }
			else						{ power = 1073741824;      suffix = "GB"; }

			// An exact multiple is rounded to a whole number, so 2048 prints as "2.00 KB";
			// otherwise the quotient is rounded to two places.
			if ((size % power) == 0)
				return String.Format("{0:N2} {1}", Math.Round((double)size / power, 0), suffix);
			else
				return String.Format("{0:N2} {1}", Math.Round((double)size / power, 2), suffix);
		}

		/// <summary>
		/// Normalizes a path on which files and directories reside, so that it does not end with a
		/// directory separator, contains directory separators only in proper shape, etc.
		/// Finally, it converts it to uppercase, if the file system is case-insensitive.
		/// </summary>
		/// <param name="path">Path to be normalized.</param>
		/// <param name="getFullPath">if set to true, full path is returned instead of relative path.</param>
		/// <param name="caseSensitive">Determines if the file system is case-sensitive. If false, enforces a strict case on file names.</param>
		/// <returns>Path with normalized formatting.</returns>
		public static string NormalizePath(string path, bool getFullPath, bool caseSensitive)
		{
			path = path.Replace('/', Path.DirectorySeparatorChar);

			if (getFullPath)
				path = Path.GetFullPath(path);

			path = path.Trim();

			// The path must be non-empty after trimming, or indexing its last character throws.
			if (path[path.Length - 1] == Path.DirectorySeparatorChar)
				path = path.Remove(path.Length - 1, 1);

			string duplicate = (new string(Path.DirectorySeparatorChar, 2)); string single = (new string(Path.DirectorySeparatorChar, 1));
			// Looping catches longer runs: three separators become two after one pass and one
			// after the next.
			while (path.Contains(duplicate))
				path = path.Replace(duplicate, single);

			if (!caseSensitive)
				path = path.ToUpperInvariant();

			return path;
		}
	}
	// END-SNIPPET

	// BEGIN-SNIPPET: CS_FILE_EXPLORER_LIST

	sealed class FileListView : BetterListView
	{
		public event PathChangedDelegate DirectoryChanged;

		public FileListView()
		{
			// In the designer the control stays unconfigured, with no columns or comparer.
			if(LicenseManager.UsageMode == LicenseUsageMode.Designtime)
				return;

			// Batches the settings and column setup below so they are applied together when
			// EndUpdate runs.
			base.BeginUpdate();

			base.ColumnsDisplayMode = BetterListViewColumnHeaderDisplayMode.Auto;
			base.HideSelection = false;
			// The comparer casts every item, so all items added to this list must be
			// FileListViewItem.
			base.ItemComparer = new FileListViewItemComparer();
			base.LayoutItemsDetails.ElementInnerPadding = new System.Windows.Forms.Padding(1);
			base.LayoutItemsDetails.ImagePadding = new System.Windows.Forms.Padding(0);
			base.View = BetterListViewView.Details;

			base.Columns.AddRange(new BetterListViewColumnHeader[] {
								  new BetterListViewColumnHeader("Name",      128),
								  new BetterListViewColumnHeader("Extension",  64),
								  new BetterListViewColumnHeader("Size",       72),
								  new BetterListViewColumnHeader("Date",       80) });

			foreach (BetterListViewColumnHeader header in base.Columns)
				header.Style = BetterListViewColumnHeaderStyle.Clickable | BetterListViewColumnHeaderStyle.Changeable;

			base.EndUpdate(true);
		}

		protected override void OnDoubleClick(EventArgs eventArgs)
		{
			base.OnDoubleClick(eventArgs);

			// EventArgs holds no location, so the item is found from the current mouse position
			// converted to client coordinates; a click on empty space finds nothing.
			BetterListViewItem item = GetItemAt(PointToClient(System.Windows.Forms.Control.MousePosition));
			if (item == null)
				return;

			// Throws if a plain BetterListViewItem was added instead of a FileListViewItem.
			FileListViewItem fileListItem = (FileListViewItem)item;

			// Double-clicking a file does nothing; only folders raise the event, and only when a
			// handler is attached.
			if (fileListItem.IsFolder)
				if (DirectoryChanged != null)
					DirectoryChanged(fileListItem.Path);
		}
	}
	// END-SNIPPET

	// BEGIN-SNIPPET: CS_FILE_EXPLORER_LIST_ITEM
	sealed class FileListViewItem : BetterListViewItem
	{
		readonly string path;
		public string Path
		{
			get { return path; }
		}

		readonly bool isFolder;
		public bool IsFolder
		{
			get { return isFolder; }
		}

		public FileListViewItem(System.Drawing.Image image, string text, string path, bool isFolder)
		{
			this.path = path;
			this.isFolder = isFolder;
			base.Image = image;
			base.Text = text;
		}
	}
	// END-SNIPPET

	// BEGIN-SNIPPET: CS_FILE_EXPLORER_ITEM_COMPARER
	sealed class FileListViewItemComparer : BetterListViewItemComparer
	{
		public override int Compare(BetterListViewItem itemA, BetterListViewItem itemB)
		{
			if (itemA != null && itemB != null)
			{
				// Folders map to 0 and files to 1, so a folder sorts before a file.
				int a = ((FileListViewItem)itemA).IsFolder ? 0 : 1;
				int b = ((FileListViewItem)itemB).IsFolder ? 0 : 1;
				int aVSb = a.CompareTo(b);

				if (aVSb != 0)
					return aVSb;
			}

			// Reached for two folders, two files or a null item; the base comparer then decides
			// the order.
			return base.Compare(itemA, itemB);
		}
	}
	// END-SNIPPET
}
