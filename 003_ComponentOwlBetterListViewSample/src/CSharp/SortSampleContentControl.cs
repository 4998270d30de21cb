/*
 * Builds the film list that the sort sample works on, plus an Unsort button and a hint label. The
 * constructor adds five sortable columns and fifteen items in one BeginUpdate/EndUpdate pair. It
 * then subscribes to ItemChecked, so checking an item re-sorts the list only while a
 * CheckBoxItemComparer is installed. CreateItem pairs each displayed sub-item text with a separate
 * Key holding the raw value. The list is exposed through ListView for code outside this control.
 */
namespace ComponentOwl.BetterListView.Samples.CSharp {
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    using ComponentOwl.Samples.CSharp;

    [ToolboxItem(false)]
    internal sealed class SortSampleContentControl : UserControl {
        private IContainer components;
        private BetterListView listView;
        private Button buttonUnsort;
        private Label label1;

        // properties

        public BetterListView ListView {
            get {
                return this.listView;
            }
        }

        // constructors

        public SortSampleContentControl() {
            this.InitializeComponent();

            // At design time the constructor stops after building the child controls, so the
            // designer gets no columns, no sample rows and no ItemChecked subscription.
            if (LicenseManager.UsageMode == LicenseUsageMode.Designtime) {
                return;
            }

            // Batches the column, item and option changes up to the EndUpdate call below.
            this.listView.BeginUpdate();

            this.listView.Columns.Add("Title", 112);
            this.listView.Columns.Add("Director", 152);
            this.listView.Columns.Add("Year", 64);
            this.listView.Columns.Add("Duration", 80);
            this.listView.Columns.Add("Rating", 64);

            foreach (BetterListViewColumnHeader column in this.listView.Columns) {
                // Every column is made clickable for sorting and is ordered through the list
                // view's ItemComparer, so whichever comparer is installed decides the order in all
                // five columns.
                column.SortMethod = BetterListViewSortMethod.ItemComparer;
                column.Style = BetterListViewColumnHeaderStyle.Sortable;
            }

            // The titles starting with digits show how orderings differ. Character by character
            // they run '2001…' < '2012' < '21 Grams' < '40 Days…' < '88 Minutes'. Comparing digit
            // runs as numbers gives 21, 40, 88, 2001, 2012.
            this.listView.Items.Add(CreateItem("Shining, The", "Stanley", "Kubrick", 1980, 119, 90));
            this.listView.Items.Add(CreateItem("Magnolia", "Paul Thomas", "Anderson", 1999, 188, 89));
            this.listView.Items.Add(CreateItem("Munich", "Steven", "Spielberg", 2005, 164, 80));
            this.listView.Items.Add(CreateItem("21 Grams", "Alejandro González", "Iñárritu", 2003, 125, 82));
            this.listView.Items.Add(CreateItem("American Psycho", "Mary", "Harron", 2000, 98, 65));
            this.listView.Items.Add(CreateItem("Terminal, The", "Steven", "Spielberg", 2004, 128, 76));
            this.listView.Items.Add(CreateItem("Barfly", "Barbet", "Schroeder", 1987, 100, 84));
            this.listView.Items.Add(CreateItem("2001: A Space Odyssey", "Stanley", "Kubrick", 1968, 141, 82));
            this.listView.Items.Add(CreateItem("Sideways", "Alexander", "Payne", 2004, 126, 76));
            this.listView.Items.Add(CreateItem("Gandhi", "Richard", "Attenborough", 1982, 188, 86));
            this.listView.Items.Add(CreateItem("Jurassic Park", "Steven", "Spielberg", 1993, 127, 84));
            this.listView.Items.Add(CreateItem("Stalker", "Andrej", "Tarkovskij", 1979, 163, 87));
            this.listView.Items.Add(CreateItem("40 Days and 40 Nights", "Michael", "Lehmann", 2002, 90, 53));
            this.listView.Items.Add(CreateItem("88 Minutes", "Jon", "Avnet", 2007, 108, 60));
            this.listView.Items.Add(CreateItem("2012", "Roland", "Emmerich", 2009, 151, 61));

            // Two-state check boxes let the user check items, which is what the ItemChecked
            // handler reacts to.
            this.listView.CheckBoxes = BetterListViewCheckBoxes.TwoState;
            this.listView.FullRowSelect = true;
            this.listView.SortedColumnsRowsHighlight = BetterListViewSortedColumnsRowsHighlight.Default;
            this.listView.View = BetterListViewView.Details;

            this.listView.EndUpdate();

            // Attached last, after EndUpdate, so the handler only sees check changes made once the
            // list is fully built.
            this.listView.ItemChecked += this.BetterListViewOnItemChecked;
        }

        // static methods

        private static BetterListViewItem CreateItem(string title, string directorName, string directorSurname, ushort year, ushort duration, byte rating) {
            // Each sub-item shows formatted text but carries the raw value in Key. For a duration
            // of 188 the text is '188 min' and the Key is the number 188. The director shows
            // 'Stanley Kubrick' with the Key 'Kubrick'. A comparer reading keys can therefore
            // order by surname or by number, where plain text would put '188 min' before '98 min'.
            BetterListViewSubItem ilvSubItemDirector = new BetterListViewSubItem(string.Format("{0} {1}", directorName, directorSurname));
            ilvSubItemDirector.Key = directorSurname;

            BetterListViewSubItem ilvSubItemYear = new BetterListViewSubItem(year.ToString());
            ilvSubItemYear.Key = year;

            BetterListViewSubItem ilvSubItemDuration = new BetterListViewSubItem(string.Format("{0} min", duration));
            ilvSubItemDuration.Key = duration;

            BetterListViewSubItem ilvSubItemRating = new BetterListViewSubItem(string.Format("{0} %", rating));
            ilvSubItemRating.Key = rating;

            // The title is the item's own text and has no Key; the four sub-items follow in column
            // order: Director, Year, Duration, Rating.
            BetterListViewItem ilvItem = new BetterListViewItem(title);

            ilvItem.SubItems.AddRange(new[] { ilvSubItemDirector, ilvSubItemYear, ilvSubItemDuration, ilvSubItemRating });

            return ilvItem;
        }

        // handlers

        private void BetterListViewOnItemChecked(object obj, BetterListViewItemCheckedEventArgs eventArgs) {
            // Only a CheckBoxItemComparer is re-applied when a check changes; with a null or any
            // other comparer the current order is left as it is.
            if ((this.listView.ItemComparer as CheckBoxItemComparer) == null) {
                return;
            }

            this.listView.Sort();
        }

        private void ButtonUnsortOnClick(object sender, EventArgs eventArgs) {
            // Restoring the unsorted order is left entirely to the list view; this control keeps
            // no copy of the original order.
            this.listView.Unsort();
        }

        // overrides

        protected override void Dispose(bool disposing) {
            if (disposing && (this.components != null)) {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        // initialization

        private void InitializeComponent() {
            this.listView = new BetterListView();
            this.buttonUnsort = new Button();
            this.label1 = new Label();
            ((ISupportInitialize)(this.listView)).BeginInit();
            this.SuspendLayout();
            this.listView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.listView.Location = new Point(0, 0);
            this.listView.Name = "listView";
            this.listView.Size = new Size(520, 256);
            this.listView.TabIndex = 0;
            this.buttonUnsort.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.buttonUnsort.FlatStyle = FlatStyle.System;
            this.buttonUnsort.Location = new Point(0, 264);
            this.buttonUnsort.Name = "buttonUnsort";
            this.buttonUnsort.Size = new Size(128, 40);
            this.buttonUnsort.TabIndex = 1;
            this.buttonUnsort.Text = "Unsort";
            this.buttonUnsort.UseVisualStyleBackColor = true;
            this.buttonUnsort.Click += this.ButtonUnsortOnClick;
            this.label1.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.label1.Location = new Point(136, 264);
            this.label1.Name = "label1";
            this.label1.Size = new Size(384, 40);
            this.label1.TabIndex = 2;
            this.label1.Text = "Shift+Click to any column to enable multi-column sorting";
            this.label1.TextAlign = ContentAlignment.MiddleCenter;
            this.AutoScaleDimensions = new SizeF(96.0f, 96.0f);
            this.AutoScaleMode = AutoScaleMode.Dpi;
            this.Controls.Add(this.label1);
            this.Controls.Add(this.buttonUnsort);
            this.Controls.Add(this.listView);
            this.Name = "SortSampleContentControl";
            this.Size = new Size(520, 304);
            ((ISupportInitialize)(this.listView)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
