/*
 * Lets the user pick a kind of data source and some binding options, then rebinds a BetterListView
 * and a DataGridView to the same source whenever a choice changes. The radio buttons, the combo
 * box and the check box hold all of the state, and the Current* properties read and write it. The
 * two-argument constructor sets the defaults while isUpdating is raised, so the change handlers
 * return early, and then calls UpdateView once. After that, each handler calls UpdateView.
 * UpdateView fetches the source from DataSources.GetDataSource, rebuilds the list view's columns
 * for the chosen method and rebinds both views.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp {
    [ToolboxItem(false)]
    internal sealed partial class DataBindOptionsControl : UserControl {
        private const DataSourceType DefaultDataSourceType = DataSourceType.ListPerson;
        private const bool DefaultBindPosition = true;
        private ColumnBindingMethod DefaultColumnBindingMethod = ColumnBindingMethod.Custom;

        private readonly BetterListView listView;
        private readonly DataGridView dataGridView;
        /// <summary>
        /// True only while the two-argument constructor sets the default choices. Setting Checked
        /// or SelectedIndex there raises the change events, and this flag makes their handlers
        /// return instead of rebinding once per control.
        /// </summary>
        private readonly bool isUpdating;

        public DataSourceType CurrentDataSourceType {
            get {
                if(radioButtonDataSourceArrayString.Checked) {
                    return DataSourceType.ArrayString;
                }
                if(radioButtonDataSourceListPerson.Checked) {
                    return DataSourceType.ListPerson;
                }
                if(radioButtonDataSoureDataTable.Checked) {
                    return DataSourceType.DataTable;
                }
                // Reached when none of the first three buttons is checked, so a group with no
                // button checked also reads as DataView.
                return DataSourceType.DataView;
            }
            private set {
                switch(value) {
                    case DataSourceType.ArrayString:
                        radioButtonDataSourceArrayString.Checked = true;
                        break;
                    case DataSourceType.ListPerson:
                        radioButtonDataSourceListPerson.Checked = true;
                        break;
                    case DataSourceType.DataTable:
                        radioButtonDataSoureDataTable.Checked = true;
                        break;
                    case DataSourceType.DataView:
                        radioButtonDataSourceDataView.Checked = true;
                        break;
                    default:
                        throw new ApplicationException(string.Format("Unknown bound object type: '{0}'.",
                            value));
                }
            }
        }

        private ColumnBindingMethod CurrentColumnBindingMethod {
            // The cast maps combo item positions straight to enum values, so the items "None",
            // "Bind columns" and "Custom" must stay aligned with the enum's numeric values.
            get { return (ColumnBindingMethod)comboBoxOptionsColumnBindingMethod.SelectedIndex; }
            set { comboBoxOptionsColumnBindingMethod.SelectedIndex = (int)value; }
        }

        private bool CurrentBindPosition {
            get { return checkBoxOptionsBindPosition.Checked; }
            set { checkBoxOptionsBindPosition.Checked = value; }
        }

        /// <summary>
        /// Only builds the child controls: listView and dataGridView stay null and UpdateView is
        /// not called.
        /// </summary>
        public DataBindOptionsControl() {
            this.InitializeComponent();
        }

        public DataBindOptionsControl(BetterListView listView, DataGridView dataGridView) {
            this.listView = listView;
            this.dataGridView = dataGridView;
            this.InitializeComponent();
            this.isUpdating = true;
            this.CurrentDataSourceType = DefaultDataSourceType;
            this.CurrentColumnBindingMethod = this.DefaultColumnBindingMethod;
            this.CurrentBindPosition = DefaultBindPosition;
            this.isUpdating = false;
            // A single rebind with all three defaults in place: ListPerson, Custom columns and
            // position binding on.
            this.UpdateView();
        }

        private void RadioButtonObjectOnCheckedChanged(object sender, EventArgs eventArgs) {
            if(this.isUpdating) {
                return;
            }
            this.UpdateView();
        }

        private void ComboBoxOptionsColumnBindingMethodOnSelectedIndexChanged(object sender, EventArgs e) {
            if(this.isUpdating) {
                return;
            }
            this.UpdateView();
        }

        private void CheckBoxOptionsOnCheckedChanged(object sender, EventArgs eventArgs) {
            if(this.isUpdating) {
                return;
            }
            this.UpdateView();
        }

        private void UpdateView() {
            // Pobierz źródło danych.
            Object dataSource;
            String displayMember;
            CustomColumnInfo[] customColumnInfos;
            DataSources.GetDataSource(this.CurrentDataSourceType, out dataSource, out displayMember,
                out customColumnInfos);
            // Przygotuj BetterListView.
            this.listView.BeginUpdate();
            // The view is unbound before its columns are cleared, so the rebuilt columns and
            // options below are all set before DataSource is assigned again near the end.
            this.listView.DataSource = null;
            this.listView.Columns.Clear();
            switch(this.CurrentColumnBindingMethod) {
                case ColumnBindingMethod.None:
                    // Brak kolumn.
                    this.listView.ColumnReorderMode = BetterListViewColumnReorderMode.Disabled;
                    this.listView.DataBindColumns = false;
                    // With no columns, each item shows only the member named by the displayMember
                    // that GetDataSource returned.
                    this.listView.DisplayMember = displayMember;
                    break;
                case ColumnBindingMethod.Enabled:
                    // Kolumny wiązane z danymi.
                    this.listView.ColumnReorderMode = BetterListViewColumnReorderMode.Manual;
                    this.listView.DataBindColumns = true;
                    break;
                case ColumnBindingMethod.Custom:
                    // Niestandardowe wiązanie danych z 
                    this.listView.ColumnReorderMode = BetterListViewColumnReorderMode.Disabled;
                    this.listView.DataBindColumns = false;
                    // Each CustomColumnInfo becomes one sortable column whose DisplayMember and
                    // ValueMember name bound members; an empty array leaves the list view with no
                    // columns.
                    foreach(var ci in customColumnInfos) {
                        this.listView.Columns.Add(new BetterListViewColumnHeader {
                            DisplayMember = ci.DisplayMember,
                            Style = BetterListViewColumnHeaderStyle.Sortable,
                            Text = ci.Text,
                            ValueMember = ci.ValueMember,
                        });
                    }
                    break;
                default:
                    throw new ApplicationException(string.Format("Unknown column binding method: '{0}'.",
                        this.CurrentColumnBindingMethod));
            }
            this.listView.DataBindPosition = this.CurrentBindPosition;
            this.listView.DataSource = dataSource;
            // Skipped for None, which has no columns to size after the Clear above.
            if(this.CurrentColumnBindingMethod != ColumnBindingMethod.None) {
                this.listView.AutoResizeColumns(BetterListViewColumnHeaderAutoResizeStyle.ColumnContent,
                    16);
            }
            if(this.CurrentColumnBindingMethod == ColumnBindingMethod.Enabled) {
                // The Enabled branch adds no columns itself; the bound columns exist only after
                // DataSource is set, so they can be made sortable only here.
                foreach(var columnHeader in this.listView.Columns) {
                    columnHeader.Style = BetterListViewColumnHeaderStyle.Sortable;
                }
            }
            this.listView.EndUpdate();
            // Przygotuj DataGridView.
            this.dataGridView.Columns.Clear();
            this.dataGridView.DataSource = dataSource;
        }
    }
}
