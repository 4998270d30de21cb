/*
 * Builds a sample list of six players in a three-column details view whose cells can be edited in
 * place. The constructor fills the columns and items through CreateItem, which stores each birth
 * date both as display text and as a DateTime sort key. Editing the name column uses plain text,
 * while the other two columns ask BetterListViewRequestEmbeddedControl for a date picker or a
 * combo box. After an edit, BetterListViewAfterLabelEdit parses the new birth date text back into
 * the sort key so that sorting by that column stays chronological.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using ComponentOwl.Samples;


namespace ComponentOwl.BetterListView.Samples.CSharp {
    
    /// <summary>
    /// Implements a control for displaying sample content.
    /// </summary>
    [ToolboxItem(false)]
    internal sealed class LabelEditContentControl : UserControl {
        
        #region -= public properties =-

        /// <summary>
        /// Gets nested list view.
        /// </summary>
        public BetterListView ListView {
            get { return listView; }
        }

        #endregion


        #region -= constructors =-

        /// <summary>
        /// Initializes a new instance of <see cref="LabelEditContentControl"/>.
        /// </summary>
        public LabelEditContentControl() {
            InitializeComponent();
            // Prevent designer from freezing.
            if (LicenseManager.UsageMode == LicenseUsageMode.Designtime) {
                // At design time the constructor stops right after InitializeComponent, so none of
                // the columns, items or event handlers below are set up.
                return;
            }
            // Column, item and property changes between BeginUpdate and EndUpdate are batched so
            // the view is not redrawn after each one.
            listView.BeginUpdate();
            listView.Columns.AddRange(new BetterListViewColumnHeader[] {
                new BetterListViewColumnHeader("Name", 128),
                new BetterListViewColumnHeader("Birthdate", 160),
                new BetterListViewColumnHeader("Position", 128)
            });
            // Every column becomes sortable by clicking its header.
            foreach (BetterListViewColumnHeader columnHeader in listView.Columns) {
                columnHeader.Style = BetterListViewColumnHeaderStyle.Sortable;
            }
            // The birth date column sorts by each sub-item's Key, a DateTime, instead of its text.
            listView.Columns[1].SortMethod = BetterListViewSortMethod.KeyComparer;
            listView.Items.AddRange(new BetterListViewItem[] {
                CreateItem("Ondřej Pavelec", 1978, 8, 31, PlayerPosition.Goaltender),
                CreateItem("Jan Hejda", 1978, 6, 18, PlayerPosition.Defenceman),
                CreateItem("Petr Čajánek", 1975, 8, 18, PlayerPosition.RightWing),
                CreateItem("Roman Červenka", 1985, 12, 10, PlayerPosition.Centre),
                CreateItem("Patrik Eliáš", 1976, 4, 13, PlayerPosition.LeftWing),
                CreateItem("Tomáš Rolinek", 1980, 2, 17, PlayerPosition.Forward)
            });
            listView.Font = WinFormsUtils.CreateFont();
            listView.FullRowSelect = true;
            // Item labels in the name column are edited as plain text, while sub-item labels get
            // whatever control the RequestEmbeddedControl handler returns.
            listView.LabelEditModeItems = BetterListViewLabelEditMode.Text;
            listView.LabelEditModeSubItems = BetterListViewLabelEditMode.CustomControl;
            listView.Parent = this;
            listView.View = BetterListViewView.Details;
            listView.EndUpdate();
            // Handlers are attached only after all data and settings are in place.
            listView.AfterLabelEdit += BetterListViewAfterLabelEdit;
            listView.RequestEmbeddedControl += BetterListViewRequestEmbeddedControl;
        }
        
        #endregion


        #region -= private methods =-

        /// <summary>
        /// Converts player position to string.
        /// </summary>
        /// <param name="playerPosition">Player position.</param>
        /// <returns>String representation of player position.</returns>
        private static string PlayerPositionToString(PlayerPosition playerPosition) {
            // Maps each enum value to display text. The same strings fill the position cells and
            // the combo box, so a value picked in the combo box matches the text of existing
            // cells. A value with no case here throws.
            switch (playerPosition) {
                default: {
                    throw new ApplicationException(string.Format("Unknown player position: '{0}'.", playerPosition));
                }
                case PlayerPosition.Centre: {
                    return "Centre";
                }
                case PlayerPosition.Defenceman: {
                    return "Defenceman";
                }
                case PlayerPosition.Forward: {
                    return "Forward";
                }
                case PlayerPosition.Goaltender: {
                    return "Goaltender";
                }
                case PlayerPosition.LeftWing: {
                    return "Left wing";
                }
                case PlayerPosition.RightWing: {
                    return "Right wing";
                }
            }
        }

        /// <summary>
        /// Handles <see cref="BetterListView.RequestEmbeddedControl"/> event.
        /// </summary>
        /// <param name="sender">Source of the event.</param>
        /// <param name="eventArgs">Event data.</param>
        private IBetterListViewEmbeddedControl BetterListViewRequestEmbeddedControl(object sender, BetterListViewRequestEmbeddedControlEventArgs eventArgs) {
            // Sub-item index 1 is the birth date column, which is edited with a date picker.
            if (eventArgs.SubItem.Index == 1) {
                return new BetterListViewDateTimePickerEmbeddedControl();
            }
            if (eventArgs.SubItem.Index == 2) {
                BetterListViewComboBoxEmbeddedControl comboBoxEmbeddedControl = new BetterListViewComboBoxEmbeddedControl();
                comboBoxEmbeddedControl.BeginUpdate();
                // Lists every PlayerPosition value in enum declaration order, converted to the
                // same text used in the cells.
                foreach (PlayerPosition playerPosition in Enum.GetValues(typeof(PlayerPosition))) {
                    comboBoxEmbeddedControl.Items.Add(PlayerPositionToString(playerPosition));
                }
                // DropDownList allows picking only one of the listed positions, not typing free
                // text.
                comboBoxEmbeddedControl.DropDownStyle = ComboBoxStyle.DropDownList;
                comboBoxEmbeddedControl.EndUpdate();
                return comboBoxEmbeddedControl;
            }
            // Index 0 is edited as plain text and does not get a control from this handler; any
            // index beyond 2 throws.
            throw new ApplicationException("Request embedded control for unsupported column.");
        }

        /// <summary>
        /// Handles <see cref="BetterListView.AfterLabelEdit"/> event.
        /// </summary>
        /// <param name="sender">Source of the event.</param>
        /// <param name="eventArgs">Event data.</param>
        private void BetterListViewAfterLabelEdit(object sender, BetterListViewLabelEditEventArgs eventArgs) {
            BetterListViewSubItem subItem = eventArgs.SubItem;
            // Only the birth date column needs follow-up. The edited text is parsed with the
            // current culture, the same culture ToShortDateString used, and stored as the Key that
            // the KeyComparer sort reads. Text that cannot be parsed makes DateTime.Parse throw.
            if (subItem.Index == 1) {
                subItem.Key = DateTime.Parse(eventArgs.Label);
            }
        }

        /// <summary>
        /// Creates item.
        /// </summary>
        /// <param name="name">Player's name.</param>
        /// <param name="year">Player's year of birth.</param>
        /// <param name="month">Player's month of birth.</param>
        /// <param name="day">Player's day of birth.</param>
        /// <param name="playerPosition">Player's position.</param>
        /// <returns>A new <see cref="BetterListViewItem"/> instance.</returns>
        private BetterListViewItem CreateItem(string name, int year, int month, int day, PlayerPosition playerPosition) {
            // Throws if the year, month and day do not form a valid date.
            DateTime birthDate = new DateTime(year, month, day);
            BetterListViewItem item = new BetterListViewItem(name);
            BetterListViewSubItem subItemBirthDate = new BetterListViewSubItem(birthDate.ToShortDateString());
            subItemBirthDate.AlignHorizontal = TextAlignmentHorizontal.Center;
            // The key, not the text, drives sorting of column 1. With texts 12/10/1985 and
            // 8/18/1975, a text sort would put 1985 first because '1' precedes '8', while the key
            // puts it after 1975.
            subItemBirthDate.Key = birthDate;
            BetterListViewSubItem subItemPosition = new BetterListViewSubItem(PlayerPositionToString(playerPosition));
            subItemPosition.AlignHorizontal = TextAlignmentHorizontal.Center;
            // Sub-items follow the item's own text, which makes them indices 1 and 2, the indices
            // the edit handlers check.
            item.SubItems.AddRange(new BetterListViewSubItem[] {
                subItemBirthDate,
                subItemPosition
            });
            return item;
        }
        
        #endregion


        #region -= public methods =-

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region -= Windows Form Designer generated code =-

        /// <summary>
        /// This method is required for Windows Forms designer support.
        /// Do not change the method contents inside the source code editor. The Forms designer might
        /// not be able to load the code.
        /// </summary>
        private void InitializeComponent() {
            this.listView = new BetterListView();
            this.label1 = new Label();
            this.label2 = new Label();
            ((ISupportInitialize)this.listView).BeginInit();
            this.SuspendLayout();
            // 
            // listView
            // 
            this.listView.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.listView.HideSelectionMode = BetterListViewHideSelectionMode.WhenFocusLost;
            this.listView.Location = new System.Drawing.Point(0, 0);
            this.listView.Name = "listView";
            this.listView.Size = new System.Drawing.Size(400, 256);
            this.listView.TabIndex = 0;
            // 
            // label1
            // 
            this.label1.Anchor = AnchorStyles.Left | AnchorStyles.Bottom | AnchorStyles.Right;
            this.label1.FlatStyle = FlatStyle.System;
            this.label1.Location = new System.Drawing.Point(0, 272);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(400, 23);
            this.label1.TabIndex = 1;
            this.label1.Text = "Click on selected item/sub-item or press F2 key for label edit";
            // 
            // label2
            // 
            this.label2.Anchor = AnchorStyles.Left | AnchorStyles.Bottom | AnchorStyles.Right;
            this.label2.FlatStyle = FlatStyle.System;
            this.label2.Location = new System.Drawing.Point(0, 304);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(400, 23);
            this.label2.TabIndex = 2;
            this.label2.Text = "Use left/right arrow keys to navigate through sub-items";
            // 
            // LabelEditContentControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = AutoScaleMode.Dpi;
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.listView);
            this.Name = "LabelEditContentControl";
            this.Size = new System.Drawing.Size(400, 328);
            ((ISupportInitialize)this.listView).EndInit();
            this.ResumeLayout(false);
        }

        private IContainer components;
        private BetterListView listView;
        private Label label1;
        private Label label2;
        #endregion

        #endregion
    }
}
