/*
 * Shows a bound list view with a grid below it and keeps the list view's data source in step with
 * what the user does in the list view. Most handlers ask the GetDataSourceType event what
 * DataSource holds, then cast it to that shape: a string array, a DataTable or DataView, or
 * another IList. Sorting, item reordering, adding and removing rewrite the source itself and then
 * refresh the list view's CurrencyManager, so the list view reloads from the changed source. Label
 * edits are checked against table column types, and finished edits are copied into the grid;
 * finished grid edits refresh the list view.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

using ComponentOwl.BetterListView.Collections;

namespace ComponentOwl.BetterListView.Samples.CSharp {
  [ToolboxItem(false)]
  internal sealed partial class DataBindContentControl : UserControl {
    #region Events

    /// <summary>
    /// Handlers call this event directly as a function, so a subscriber must be attached before the
    /// list view raises any event. The returned value must match DataSource's runtime type, because
    /// casts to string[], DataTable, DataView, IList or List&lt;Person&gt; follow from it.
    /// </summary>
    public event GetDataSourceTypeDelegate GetDataSourceType;

    #endregion

    #region Public properties

    public BetterListView ControlListView {
      get { return this.listView; }
    }

    public DataGridView ControlDataGridView {
      get { return this.dataGridView; }
    }

    #endregion

    #region Constructors

    /// <summary>
    /// In design mode the constructor stops after InitializeComponent, so the designer gets the
    /// plain controls with no handlers attached.
    /// </summary>
    public DataBindContentControl() {
      this.InitializeComponent();

      if (LicenseManager.UsageMode == LicenseUsageMode.Designtime) {
        return;
      }

      this.listView.FullRowSelect = true;
      this.listView.HideSelection = false;
      this.listView.ItemReorderMode = BetterListViewItemReorderMode.AcrossSubItems;
      this.listView.LabelEditActivation = BetterListViewLabelEditActivation.DoubleClick;
      this.listView.LabelEditModeItems = BetterListViewLabelEditMode.AfterFocus;
      this.listView.LabelEditModeSubItems = BetterListViewLabelEditMode.AfterFocus;
      this.listView.SortVirtual = true;
      this.listView.View = BetterListViewView.Details;

      this.listView.AfterItemSort += this.BetterListViewOnAfterItemSort;
      this.listView.AfterLabelEdit += this.BetterListViewOnAfterLabelEdit;
      this.listView.AfterLabelEditCancel += this.BetterListViewOnAfterLabelEditCancel;
      this.listView.ColumnReordered += this.BetterListViewOnColumnReordered;
      this.listView.ItemReorder += this.BetterListViewOnItemReorder;
      this.listView.SelectedItemsChanged += this.BetterListViewOnSelectedItemsChanged;
      this.listView.RequestEmbeddedControl += this.BetterListViewOnRequestEmbeddedControl;
    }

    #endregion

    #region Private methods

    /// <summary>
    /// Rewrites the order of the bound data itself to match the list view's sort list, so the
    /// binding then reloads the items in sorted order. String arrays and other lists are sorted in
    /// parallel with the items; tables are sorted through a DataView sort expression.
    /// </summary>
    private void BetterListViewOnAfterItemSort(object sender, BetterListViewAfterItemSortEventArgs eventArgs) {
      DataSourceType dataSource = this.GetDataSourceType();
      if (dataSource == DataSourceType.ArrayString) {
        string[] array = (string[]) this.listView.DataSource;
        string[] tempArray = new string[array.Length];
        array.CopyTo(tempArray, 0);
        BetterListViewItem[] itemArray = new BetterListViewItem[tempArray.Length];
        this.listView.Items.CopyTo(itemArray, 0);

        BetterListViewItemComparer itemComparer = this.listView.ItemComparer;
        // The comparer gets the current sort list and columns before it is passed to Array.Sort.
        itemComparer.SetSortList(this.listView.SortList, this.listView.Columns, true);

        // Sorts the items as keys and permutes tempArray in step with them, so tempArray must have
        // exactly as many strings as the list has items. Example: items "b","a" sorted ascending
        // on column 0 leave tempArray as "a","b".
        Array.Sort(itemArray, tempArray, itemComparer);
        // Copies the result back into the existing array, so DataSource still refers to the same
        // array object.
        tempArray.CopyTo(array, 0);
      }
      else if (dataSource == DataSourceType.DataTable || dataSource == DataSourceType.DataView) {
        // Table rows are not moved. A DataTable is sorted through its DefaultView.
        DataView dataView = dataSource == DataSourceType.DataView ?
          (DataView) this.listView.DataSource :
          ((DataTable) this.listView.DataSource).DefaultView;
        StringBuilder dataViewSort = new StringBuilder();
        foreach (BetterListViewSortInfo sortInfo in this.listView.SortList) {
          BetterListViewColumnHeader column = this.listView.Columns[sortInfo.ColumnIndex];
          // Two sort entries, Name ascending and Age descending, give "Name ASC, Age DESC". A
          // column's ValueMember is used in place of its DisplayMember when it is set.
          dataViewSort.AppendFormat(
            "{0}{1} {2}",
            dataViewSort.Length == 0 ? string.Empty : ", ",
            !string.IsNullOrEmpty(column.ValueMember) ? column.ValueMember : column.DisplayMember,
            sortInfo.OrderAscending ? "ASC" : "DESC"
            );
        }
        dataView.Sort = dataViewSort.ToString();
      }
      else {
        // Any other source is read as an IList, sorted in parallel with the items, then cleared
        // and refilled, so the same collection object stays bound.
        IList collection = (IList) this.listView.DataSource;
        BetterListViewItem[] itemArray = new BetterListViewItem[collection.Count];
        object[] objectArray = new object[collection.Count];
        this.listView.Items.CopyTo(itemArray, 0);
        collection.CopyTo(objectArray, 0);

        BetterListViewItemComparer itemComparer = this.listView.ItemComparer;
        itemComparer.SetSortList(this.listView.SortList, this.listView.Columns, true);

        Array.Sort(itemArray, objectArray, itemComparer);
        collection.Clear();
        foreach (object obj in objectArray) {
          collection.Add(obj);
        }
      }
      ((CurrencyManager) this.listView.BindingContext[this.listView.DataSource]).Refresh();
    }

    /// <summary>
    /// Copies the edited item's values into the grid. The item index is used as the grid row index,
    /// and the column count is the smaller of the item's sub-item count and the grid's column
    /// count. Example: 3 sub-items and 2 grid columns update grid columns 0 and 1.
    /// </summary>
    private void BetterListViewOnAfterLabelEdit(object sender, BetterListViewLabelEditEventArgs eventArgs) {
      int itemIndex = eventArgs.SubItem.Item.Index;
      for (int index = 0; index < Math.Min(eventArgs.SubItem.Item.SubItems.Count, this.dataGridView.ColumnCount); index++) {
        this.dataGridView.UpdateCellValue(index, itemIndex);
      }
    }

    /// <summary>
    /// Only table sources get this type check; for every other source the label is accepted as
    /// typed.
    /// </summary>
    private void BetterListViewOnAfterLabelEditCancel(object sender, BetterListViewLabelEditCancelEventArgs eventArgs) {
      DataSourceType dataSource = this.GetDataSourceType();
      if (dataSource != DataSourceType.DataTable && dataSource != DataSourceType.DataView) {
        return;
      }

      // The edited cell shows the member its column displays (without columns, the list's
      // DisplayMember). When the label cannot be converted to that member's type,
      // ConvertFromString throws and the edit is cancelled.
      string member = this.listView.Columns.Count != 0 ?
        this.listView.Columns[eventArgs.SubItem.Index].DisplayMember :
        this.listView.DisplayMember;
      DataTable table = dataSource == DataSourceType.DataView ? ((DataView) this.listView.DataSource).Table : (DataTable) this.listView.DataSource;
      // The member name looks up a column of the table, and that column's DataType chooses the
      // TypeConverter.
      Type dataType = table.Columns[member].DataType;
      TypeConverter converter = TypeDescriptor.GetConverter(dataType);

      try {
        // The converted value is discarded; only whether the conversion throws matters.
        converter.ConvertFromString(eventArgs.Label);
      }
      catch {
        // Any exception from the conversion counts as an invalid value.
        MessageBox.Show("Provided value is not valid.", "Label Edit", MessageBoxButtons.OK, MessageBoxIcon.Warning);
        eventArgs.CancelEdit = true;
      }
    }

    /// <summary>
    /// The handler only shows a message and does not undo the reorder.
    /// </summary>
    private void BetterListViewOnColumnReordered(object sender, BetterListViewColumnReorderedEventArgs eventArgs) {
      if (this.listView.DataBindColumns) {
        MessageBox.Show(
          string.Format(
            "Cannot reorder bound columns.{0}" +
            "Set 'Column binding mehtod' to 'Custom' for sorting.",
            Environment.NewLine
            ),
          "Column Reorder",
          MessageBoxButtons.OK,
          MessageBoxIcon.Information
          );
      }
    }

    /// <summary>
    /// Rebuilds the source in the new order while binding is suspended and list painting is paused.
    /// Moved items go in as one block before the target index.
    /// </summary>
    private void BetterListViewOnItemReorder(object sender, BetterListViewItemReorderEventArgs eventArgs) {
      CurrencyManager bindingContext = (CurrencyManager) this.listView.BindingContext[this.listView.DataSource];
      bindingContext.SuspendBinding();
      this.listView.BeginUpdate();

      Set<int> sourceIndices = new Set<int>();
      foreach (BetterListViewItem item in eventArgs.SourceItems) {
        sourceIndices.Add(item.Index);
      }

      DataSourceType dataSource = this.GetDataSourceType();
      if (dataSource == DataSourceType.ArrayString) {
        string[] array = (string[]) this.listView.DataSource;
        string[] tempArray = new string[array.Length];
        array.CopyTo(tempArray, 0);
        // The loop runs to Length inclusive, so a target index equal to the count appends the
        // block at the end. Example: A,B,C,D with B moved to target 3 gives A,C,B,D.
        for (int index1 = 0, index2 = 0; index1 <= tempArray.Length; index1++) {
          if (index1 == eventArgs.TargetAddress.Index) {
            // Moved items go in as a block, in the order sourceIndices enumerates them.
            foreach (int item in sourceIndices) {
              // Each source index is written exactly once, so index2 ends at the array's length
              // and the array is refilled in place.
              array[index2] = tempArray[item];
              index2++;
            }
          }
          if (index1 < tempArray.Length && !sourceIndices.Contains(index1)) {
            array[index2] = tempArray[index1];
            index2++;
          }
        }
      }
      else if (dataSource == DataSourceType.DataTable || dataSource == DataSourceType.DataView) {
        // Rows are copied into new detached rows before Clear, because Clear removes the
        // originals. The re-added rows are new DataRow objects, not the old ones.
        DataTable table = dataSource == DataSourceType.DataView ? ((DataView) this.listView.DataSource).Table : (DataTable) this.listView.DataSource;
        List<DataRow> rowList = new List<DataRow>(table.Rows.Count);
        for (int index1 = 0; index1 < table.Rows.Count; index1++) {
          DataRow newRow = table.NewRow();
          newRow.ItemArray = table.Rows[index1].ItemArray;
          rowList.Add(newRow);
        }
        table.Rows.Clear();
        for (int index1 = 0; index1 <= rowList.Count; index1++) {
          if (index1 == eventArgs.TargetAddress.Index) {
            foreach (int item in sourceIndices) {
              table.Rows.Add(rowList[item]);
            }
          }
          if (index1 < rowList.Count && !sourceIndices.Contains(index1)) {
            table.Rows.Add(rowList[index1]);
          }
        }
      }
      else {
        // Other lists are copied to an array, cleared, and then refilled in the new order.
        IList collection = (IList) this.listView.DataSource;
        object[] array = new object[collection.Count];
        collection.CopyTo(array, 0);
        collection.Clear();
        for (int index1 = 0; index1 <= array.Length; index1++) {
          if (index1 == eventArgs.TargetAddress.Index) {
            foreach (int item in sourceIndices) {
              collection.Add(array[item]);
            }
          }
          if (index1 < array.Length && !sourceIndices.Contains(index1)) {
            collection.Add(array[index1]);
          }
        }
      }

      // Binding resumes and refreshes before EndUpdate, so the list view repaints once, with the
      // reloaded items.
      bindingContext.ResumeBinding();
      bindingContext.Refresh();
      this.listView.EndUpdate();
    }

    /// <summary>
    /// Remove is enabled only while at least one item is selected.
    /// </summary>
    private void BetterListViewOnSelectedItemsChanged(object sender, BetterListViewSelectedItemsChangedEventArgs eventArgs) {
      this.buttonRemoveListView.Enabled = eventArgs.SelectedItemsNew.Count != 0;
    }

    /// <summary>
    /// Picks the inline editor for a cell from the source type and the cell's member. A string
    /// array gets a text box only in its first column; its other columns get null.
    /// </summary>
    private IBetterListViewEmbeddedControl BetterListViewOnRequestEmbeddedControl(object sender, BetterListViewRequestEmbeddedControlEventArgs eventArgs) {
      IBetterListViewEmbeddedControl control;
      switch (this.GetDataSourceType()) {
        case DataSourceType.ArrayString: {
            if (eventArgs.SubItem.Index == 0) {
              control = new BetterListViewTextBoxEmbeddedControl();
            }
            else {
              control = null;
            }
            break;
          }
        case DataSourceType.ListPerson: {
            // Without columns, the cell shows the list's DisplayMember.
            string columnMember = this.listView.Columns.Count != 0 ?
              this.listView.Columns[eventArgs.SubItem.Index].DisplayMember :
              this.listView.DisplayMember;
            if (columnMember.Equals("Name", StringComparison.Ordinal)) {
              control = new BetterListViewTextBoxEmbeddedControl();
            }
            else if (columnMember.Equals("Age", StringComparison.Ordinal)) {
              BetterListViewComboBoxEmbeddedControl embeddedControl = new BetterListViewComboBoxEmbeddedControl();
              embeddedControl.DropDownStyle = ComboBoxStyle.DropDownList;
              // Caps the combo box width at 64 while keeping its own height.
              embeddedControl.MaximumSize = new Size(64, embeddedControl.Height);
              embeddedControl.BeginUpdate();
              // Adds 61 choices, 20 to 80 inclusive, as boxed integers.
              for (int index = 20; index <= 80; index++) {
                embeddedControl.Items.Add(index);
              }
              embeddedControl.EndUpdate();
              control = embeddedControl;
            }
            else if (columnMember.Equals("Gender", StringComparison.Ordinal)) {
              BetterListViewComboBoxEmbeddedControl embeddedControl = new BetterListViewComboBoxEmbeddedControl();
              embeddedControl.DropDownStyle = ComboBoxStyle.DropDownList;
              embeddedControl.BeginUpdate();
              // Offers the PersonGender member names as strings.
              foreach (string name in Enum.GetNames(typeof(PersonGender))) {
                embeddedControl.Items.Add(name);
              }
              embeddedControl.EndUpdate();
              control = embeddedControl;
            }
            else {
              control = new BetterListViewTextBoxEmbeddedControl();
            }
            break;
          }
        default: {
            control = new BetterListViewTextBoxEmbeddedControl();
            break;
          }
      }
      return control;
    }

    /// <summary>
    /// Refreshing the list view's CurrencyManager makes it show values changed in the grid.
    /// </summary>
    private void DataGridViewOnCellEndEdit(object sender, DataGridViewCellEventArgs eventArgs) {
      ((CurrencyManager) this.listView.BindingContext[this.listView.DataSource]).Refresh();
    }

    /// <summary>
    /// Appends a blank record to the source, selects it and starts a label edit on the list view.
    /// Arrays are refused because their length is fixed.
    /// </summary>
    private void ButtonAddListViewOnClick(object sender, EventArgs e) {
      DataSourceType dataSource = this.GetDataSourceType();
      if (dataSource == DataSourceType.ArrayString) {
        MessageBox.Show(
          "Cannot add new items in a fixed-size array.",
          "Add Row",
          MessageBoxButtons.OK,
          MessageBoxIcon.Information
          );
        return;
      }

      DataRow newRow = null;
      if (dataSource == DataSourceType.ListPerson) {
        ((List<Person>) this.listView.DataSource).Add(new Person());
      }
      else if (dataSource == DataSourceType.DataTable || dataSource == DataSourceType.DataView) {
        DataTable table = dataSource == DataSourceType.DataTable ? (DataTable) this.listView.DataSource : ((DataView) this.listView.DataSource).Table;
        newRow = table.NewRow();
        table.Rows.Add(newRow);
      }
      else {
        // Any other source type stops here, before the binding is touched.
        throw new ApplicationException(
          string.Format(
            "Unknown data source: '{0}'.",
            dataSource
            )
          );
      }

      CurrencyManager bindingContext = (CurrencyManager) this.listView.BindingContext[this.listView.DataSource];
      bindingContext.Refresh();
      // Moves to the row just appended so that BeginEdit opens it. A sorted view puts a new table row
      // in its sorted place, so that place is looked up.
      bindingContext.Position = bindingContext.Count - 1;
      // newRow stays null for a List<Person> source, so this search runs only for table rows.
      for (int index = 0; newRow != null && index < bindingContext.Count; index++) {
        if (((DataRowView) bindingContext.List[index]).Row == newRow) {
          bindingContext.Position = index;
        }
      }
      this.listView.Focus();
      this.listView.BeginEdit();
    }

    /// <summary>
    /// Removes the selected items from the source through the CurrencyManager, then restores a
    /// current row near where removal started.
    /// </summary>
    private void ButtonRemoveListViewOnClick(object sender, EventArgs eventArgs) {
      if (this.GetDataSourceType() == DataSourceType.ArrayString) {
        MessageBox.Show(
          "Cannot remove items from a fixed-size array.",
          "Remove Row",
          MessageBoxButtons.OK,
          MessageBoxIcon.Information
          );
        return;
      }

      CurrencyManager bindingContext = (CurrencyManager) this.listView.BindingContext[this.listView.DataSource];
      BetterListViewSelectedIndexCollection selectedIndices = this.listView.SelectedIndices;

      int targetIndex;
      // With DataBindPosition the binding position is kept; otherwise the first selected index is
      // kept, or 0 when nothing is selected.
      if (this.listView.DataBindPosition) {
        targetIndex = bindingContext.Position;
      }
      else {
        targetIndex = selectedIndices.Count != 0 ?
          selectedIndices[0] :
          0;
      }

      // The indices are copied first, since each removal reloads the list's items and selection.
      int[] removedIndices = new int[selectedIndices.Count];
      for (int index = 0; index < removedIndices.Length; index++) {
        removedIndices[index] = selectedIndices[index];
      }

      bindingContext.SuspendBinding();
      this.listView.BeginUpdate();
      // Removing from the highest index down keeps the lower indices valid. Example: selected 1
      // and 3 removes 3 first, then 1.
      for (int index = removedIndices.Length - 1; index >= 0; index--) {
        bindingContext.RemoveAt(removedIndices[index]);
      }
      this.listView.EndUpdate();
      bindingContext.ResumeBinding();
      bindingContext.Refresh();
      // Clamps the target to the new last index. Example: 5 rows, 3 and 4 selected, target 3; 3
      // rows remain, so the target becomes 2.
      targetIndex = Math.Min(targetIndex, bindingContext.Count - 1);
      if (this.listView.DataBindPosition) {
        bindingContext.Position = targetIndex;
      }
      else {
        this.listView.SelectedIndices.Set(new int[] { targetIndex });
      }
    }

    #endregion

    #region Protected methods

    /// <summary>
    /// Disposes the designer's component container, if one was created, before the base control is
    /// disposed.
    /// </summary>
    protected override void Dispose(bool disposing) {
      if (disposing && this.components != null) {
        this.components.Dispose();
      }
      base.Dispose(disposing);
    }

    #endregion
  }
}
