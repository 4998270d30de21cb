/*
 * Builds a demo task list: it loads embedded images, creates a TaskListView with five typed
 * columns, two groups and nested task items, then attaches handlers for column reordering,
 * editing, check boxes and the urgent flag. AddTaskItem gives every task the same four sub-items.
 * Their Key values (TaskPriority, DateTime, short, bool) are what the custom drawing in
 * TaskListView and the embedded editors read. Check states and percentages are derived from child
 * items: the constructor computes them once inside BeginUpdate/EndUpdate, and
 * BetterListViewCheckedItemsChanged keeps check states consistent afterwards, with isUpdating
 * guarding against reentry.
 */
using System;
using System.Windows.Forms;
using ComponentOwl.Samples;
using System.Drawing;
using System.Reflection;

namespace ComponentOwl.BetterListView.Samples.CSharp {
    [SampleControl("Overview", "", "Overall look and feel of the Better ListView control.", SampleOptions.RecommendedOnly)]
    internal sealed class OverviewSampleControl : SampleControl {

        /// <summary>
        /// Names of embedded resources read with GetManifestResourceStream; each must match a
        /// resource name in the assembly exactly, otherwise the stream is null and Image.FromStream
        /// in the constructor throws.
        /// </summary>
        private const string PathIconTasks = @"ComponentOwl.BetterListView.Samples.CSharp.Samples.OverviewSample.Resources.icon-tasks.png";
        private const string PathIconTask = @"ComponentOwl.BetterListView.Samples.CSharp.Samples.OverviewSample.Resources.icon-task.png";
        private const string PathIconSubtask = @"ComponentOwl.BetterListView.Samples.CSharp.Samples.OverviewSample.Resources.icon-subtask.png";
        private const string PathIconNotes = @"ComponentOwl.BetterListView.Samples.CSharp.Samples.OverviewSample.Resources.icon-notes.png";
        private const string PathIconCalendar = @"ComponentOwl.BetterListView.Samples.CSharp.Samples.OverviewSample.Resources.icon-calendar.png";
        private const string PathIconUrgent = @"ComponentOwl.BetterListView.Samples.CSharp.Samples.OverviewSample.Resources.icon-urgent.png";
        private const string PathImageBackground = @"ComponentOwl.BetterListView.Samples.CSharp.Samples.OverviewSample.Resources.image-background.jpg";

        /// <summary>
        /// Images shared by columns, groups and items for the lifetime of the control; iconUrgent
        /// is also assigned and cleared in BetterListViewMouseUp to toggle the urgent flag.
        /// </summary>
        private readonly Image iconTasks;
        private readonly Image iconTask;
        private readonly Image iconSubtask;
        private readonly Image iconNotes;
        private readonly Image iconCalendar;
        private readonly Image iconUrgent;
        private readonly Image imageBackground;

        /// <summary>
        /// Set while BetterListViewCheckedItemsChanged is adjusting check states, so any nested
        /// call of that handler during the adjustment returns at once instead of reprocessing the
        /// handler's own changes.
        /// </summary>
        private bool isUpdating;

        public OverviewSampleControl()
            : base(640, 640, false) {

            // Load icons and images:

            Assembly currentExe = Assembly.GetExecutingAssembly();
            iconTasks = Image.FromStream(currentExe.GetManifestResourceStream(PathIconTasks));
            iconTask = Image.FromStream(currentExe.GetManifestResourceStream(PathIconTask));
            iconSubtask = Image.FromStream(currentExe.GetManifestResourceStream(PathIconSubtask));
            iconNotes = Image.FromStream(currentExe.GetManifestResourceStream(PathIconNotes));
            iconCalendar = Image.FromStream(currentExe.GetManifestResourceStream(PathIconCalendar));
            iconUrgent = Image.FromStream(currentExe.GetManifestResourceStream(PathIconUrgent));
            imageBackground = Image.FromStream(currentExe.GetManifestResourceStream(PathImageBackground));


            // Create list:

            TaskListView listView = new TaskListView();
            // All setup below runs inside one update block, closed by EndUpdate only after the
            // derived check states and percentages are computed.
            listView.BeginUpdate();


            // Add columns:

            listView.Columns.AddRange(
                new TaskListViewColumnHeader(TaskListViewColumnType.Name, "Task Name", 292),
                new TaskListViewColumnHeader(TaskListViewColumnType.Priority, "Priority", 72),
                new TaskListViewColumnHeader(TaskListViewColumnType.DateCreated, "Date Created", 112),
                new TaskListViewColumnHeader(TaskListViewColumnType.PercentDone, "% Done", 56),
                new TaskListViewColumnHeader(TaskListViewColumnType.Urgent, "!", 26)
            );

            // Modify my columns:

            listView.Columns[1].MinimumWidth = 64;
            // These indices follow the AddRange order above: 1 is Priority, 2 is Date Created and
            // 4 is the urgent flag column, so reordering that list requires changing these
            // indices.
            listView.Columns[1].MaximumWidth = 160;
            listView.Columns[2].Image = iconCalendar;
            listView.Columns[4].AlignHorizontal = TextAlignmentHorizontal.Center;


            // Create groups:
            listView.Groups.AddRange(
                new BetterListViewGroup {
                    Header = @"Tasks for Phil",
                    Image = iconTasks
                },
                new BetterListViewGroup {
                    Header = @"Tasks for Susan",
                    Image = iconTasks,
                    IsExpanded = false
                }
            );


            // Tasks for Phil:

            BetterListViewItem itemTask1 = AddTaskItem(listView, "Fix cofee machine in sales dept", TaskPriority.High, new DateTime(2011, 7, 1), 33, 0, null);

            // A notes child is added directly to ChildItems rather than through AddTaskItem, so it
            // has no priority, date, percentage or urgent sub-items, and its check box is hidden.
            BetterListViewItem itemSubtask1_1 = new BetterListViewItem("Notes: Maybe some rock-hard beans stuck in it.") {
                CheckBoxAppearance = BetterListViewCheckBoxAppearance.None,
                Font = new Font("Tahoma", 9, FontStyle.Italic),
                Image = iconNotes,
                ForeColor = Color.Gray,
                TextTrimming = TextTrimming.EllipsisWord
            };
            itemTask1.ChildItems.Add(itemSubtask1_1);

            BetterListViewItem itemTask2 = AddTaskItem(
                listView, "Check Pete's tablet", TaskPriority.Medium, new DateTime(2011, 6, 20), 0, 0, null
            );

            // Created without a date: AddTaskItem leaves the date text empty, so
            // BetterListViewRequestEmbeddedControl offers no date picker for this row.
            BetterListViewItem itemTask3 = AddTaskItem(listView, "Fix issues no. 314 - 316", TaskPriority.Urgent, null, 0, 0, null);
            // Only a starting value: the loop before EndUpdate recomputes this state from the
            // three sub-tasks added next, one of which is set Checked below.
            itemTask3.CheckState = CheckState.Indeterminate;

            // Passing itemTask3 as the parent makes this a child item, with no group and the
            // sub-task icon.
            BetterListViewItem itemSubtask3_1 = AddTaskItem(
                listView, "Issue no. 314: The robotic cat keeps barking", TaskPriority.None, new DateTime(2010, 5, 15), 20, 0, itemTask3
            );

            BetterListViewItem itemSubtask3_2 = AddTaskItem(
                listView, "Issue no. 315: Tighten all the screws", TaskPriority.None, new DateTime(2010, 5, 20), 45, 0, itemTask3
            );
            itemSubtask3_2.CheckState = CheckState.Checked;

            BetterListViewItem itemSubtask3_3 = AddTaskItem(listView, "Issue no. 316: Fix automatic backup", TaskPriority.None, new DateTime(2010, 4, 7), 7, 0, itemTask3);

            AddTaskItem(listView, "Replace fan in my notebook", TaskPriority.Medium, new DateTime(2011, 3, 10), 12, 0, null);


            // Tasks for Susan:

            AddTaskItem(listView, "Golf on Monday!", TaskPriority.Medium, new DateTime(2011, 7, 25), 7, 1, null);

            // The 50 given here is replaced during the initial computation by the average of its
            // children, (60 + 0) / 2 = 30.
            BetterListViewItem itemTask3_1 = AddTaskItem(listView, "Learn piano", TaskPriority.Low, new DateTime(2004, 1, 28), 50, 1, null);

            BetterListViewItem itemSubtask3_1_1 = AddTaskItem(listView, "Find a good teacher", TaskPriority.None, new DateTime(2009, 3, 3), 60, 1, itemTask3_1);
            BetterListViewItem itemSubtask3_1_2 = AddTaskItem(
                listView, "Buy a digital piano", TaskPriority.None, new DateTime(2008, 1, 16), 0, 1, itemTask3_1
            );

            // Collapses this task so its two sub-tasks start hidden.
            itemTask3_1.IsExpanded = false;


            listView.BackColor = Color.White;
            listView.BackgroundImage = imageBackground;
            listView.BackgroundImageAlignment = ContentAlignment.BottomRight;
            listView.BackgroundImageLayout = ImageLayout.None;
            listView.CheckBoxes = BetterListViewCheckBoxes.TreeView;
            listView.ColumnReorderMode = BetterListViewColumnReorderMode.Visual;
            listView.FontColumns = WinFormsUtils.CreateFont(9);
            listView.FontItems = WinFormsUtils.CreateFont(10);
            listView.ItemReorderMode = BetterListViewItemReorderMode.InGroupsOnly;
            listView.ItemReorderOptions = BetterListViewItemReorderOptions.DragBetweenItems | BetterListViewItemReorderOptions.KeepSourceItemSelected;
            // Label editing starts on a second click; the editor for each column is chosen in
            // BetterListViewRequestEmbeddedControl.
            listView.LabelEditActivation = BetterListViewLabelEditActivation.SecondClick;
            listView.LabelEditModeItems = BetterListViewLabelEditMode.LoseFocusOrEscape;
            listView.LabelEditModeSubItems = BetterListViewLabelEditMode.LoseFocusOrEscape;
            listView.LayoutItemsDetailsColumns.MaximumTextLines = 3;
            listView.ShowGroups = true;


            // Derives each item's check state and percentage from its children once, because the
            // items were added with fixed values; for itemTask3 the sub-task percentages 20, 45
            // and 7 give 72 / 3 = 24.
            foreach (BetterListViewItem item in listView.Items) {
                UpdateCheckBoxFromChildren(item);
                UpdatePercentageFromChildren(listView, item);
            }

            listView.EndUpdate();

            // Handlers are attached after EndUpdate, so none of the setup changes above reach
            // them.
            listView.ColumnReorder += new BetterListViewColumnReorderEventHandler(BetterListViewColumnReorder);
            listView.CheckedItemsChanged += new BetterListViewCheckedItemsChangedEventHandler(BetterListViewCheckedItemsChanged);
            listView.MouseUp += new MouseEventHandler(BetterListViewMouseUp);
            listView.RequestEmbeddedControl += new BetterListViewRequestEmbeddedControlEventHandler(BetterListViewRequestEmbeddedControl);


            SetControls(listView, null, null);
        }

        /// <summary>
        /// Cancels any reorder that moves the first column or drops another column into its place,
        /// so the task name column stays at index 0.
        /// </summary>
        private void BetterListViewColumnReorder(object sender, BetterListViewColumnReorderEventArgs eventArgs) {
            if (eventArgs.IndexSource == 0 || eventArgs.IndexTarget == 0) {
                MessageBox.Show(
                    "'Task' column should be always the first column.",
                    "Column Reorder", MessageBoxButtons.OK, MessageBoxIcon.Information
                );
                eventArgs.Cancel = true;
            }
        }

        /// <summary>
        /// Keeps the check states of the tree consistent after a user change. A user-set
        /// Indeterminate is turned into a real state, each changed item pushes its state down to
        /// its descendants, and then each item in listView.Items is recomputed from its children.
        /// </summary>
        private void BetterListViewCheckedItemsChanged(object sender, BetterListViewCheckedItemsChangedEventArgs eventArgs) {
            if (isUpdating) {
                return;
            }
            isUpdating = true;
            TaskListView listView = (TaskListView)sender;
            listView.BeginUpdate();

            // When indeterminate state is set by user, we need to change it:
            for (int i = 0; i < eventArgs.Items.Count; i++) {
                BetterListViewItem item = eventArgs.Items[i];
                if (eventArgs.NewCheckState == CheckState.Indeterminate) {
                    // Example: an item that was Checked and is clicked to Indeterminate becomes
                    // Unchecked, and one that was Unchecked or Indeterminate becomes Checked, so a
                    // user click never leaves the mixed state in place.
                    item.CheckState = (eventArgs.OldCheckStates[i] != CheckState.Checked) ? CheckState.Checked : CheckState.Unchecked;
                }
            }

            // The push down has to come before the recomputation, otherwise parents would be
            // rebuilt from children that still hold their old states.
            foreach (BetterListViewItem item in eventArgs.Items) {
                UpdateCheckBoxToChildren(item);
            }
            foreach (BetterListViewItem item in listView.Items) {
                UpdateCheckBoxFromChildren(item);
            }

            listView.EndUpdate();
            isUpdating = false;
        }

        /// <summary>
        /// Toggles the urgent icon when the mouse is released over an urgent cell of the single
        /// selected item. Clicks on other cells, with several items selected, or on an unselected
        /// row change nothing.
        /// </summary>
        private void BetterListViewMouseUp(object sender, MouseEventArgs eventArgs) {
            BetterListView listView = (BetterListView)sender;

            // We do not want to toggle urgency flag if clicked somewhere else then on urgent flag.
            // Also, we must toggle it on selected items only:

            BetterListViewSubItem subItem = listView.GetSubItemAt(eventArgs.Location);
            // GetSubItemAt returns null outside any cell. The cast assumes every column is a
            // TaskListViewColumnHeader, as all the columns added in the constructor are.
            if (subItem == null || ((TaskListViewColumnHeader)listView.Columns[subItem.Index]).ColumnType != TaskListViewColumnType.Urgent) {
                return;
            }
            BetterListViewSelectedItemCollection itemsSelected = listView.SelectedItems;
            if (itemsSelected.Count != 1 || !object.ReferenceEquals(itemsSelected[0], subItem.Item)) {
                return;
            }

            listView.BeginUpdate();
            // Image and Key are changed together, so the bool Key stays equal to whether the icon
            // is shown, the same pairing AddTaskItem sets up.
            subItem.Image = subItem.Image == null ? iconUrgent : null;
            subItem.Key = (subItem.Image != null);
            listView.EndUpdate();
        }

        /// <summary>
        /// Chooses the editor for a cell by the type of its column: a text box for the name, the
        /// priority combo box, a date picker only when the date cell has text, and no control for
        /// percentage or urgent cells.
        /// </summary>
        private IBetterListViewEmbeddedControl BetterListViewRequestEmbeddedControl(object sender, BetterListViewRequestEmbeddedControlEventArgs eventArgs) {
            BetterListView listView = (BetterListView)sender;

            // Determine what column we are about to modify:
            TaskListViewColumnType columnType = ((TaskListViewColumnHeader)listView.Columns[eventArgs.SubItem.Index]).ColumnType;

            // Determine what control to display:
            IBetterListViewEmbeddedControl control;
            switch (columnType) {
                case TaskListViewColumnType.Name:
                    control = new BetterListViewTextBoxEmbeddedControl();
                    break;
                case TaskListViewColumnType.Priority:
                    control = new TaskPriorityEmbeddedControl();
                    break;
                case TaskListViewColumnType.DateCreated:
                    // Tasks created without a date have empty text here, so they get no date
                    // picker.
                    control = string.IsNullOrEmpty(eventArgs.SubItem.Text) ? null : new BetterListViewDateTimePickerEmbeddedControl();
                    break;
                case TaskListViewColumnType.PercentDone:
                    control = null;
                    break;
                case TaskListViewColumnType.Urgent:
                    control = null;
                    break;
                default:
                    // A column type added to the enum without a case here throws as soon as a cell
                    // in that column is edited.
                    throw new ApplicationException(string.Format("Unknown column type: '{0}'.", columnType));
            }

            // Update control placement (align horizontally to center - makes editing active controls consistent):
            eventArgs.ControlPlacement = new BetterListViewEmbeddedControlPlacement(
                eventArgs.ControlPlacement.BoundsText,
                eventArgs.ControlPlacement.BoundsCell,
                true,
                ContentAlignment.MiddleCenter
            );


            // Configure control:

            if (control != null) {

                // Limit width of drop down controls to no more than 104 px:
                if (columnType == TaskListViewColumnType.Priority || columnType == TaskListViewColumnType.DateCreated) {
                    // Both drop-down editors are cast to Control so that MaximumSize can be
                    // changed; only the width is capped at 104 px, and the existing height limit
                    // is kept.
                    Control controlCast = (Control)control;
                    controlCast.MaximumSize = new Size(104, controlCast.MaximumSize.Height);
                }
            }

            return control;
        }

        /// <summary>Performs (recursive) items check states update (bottom-up).</summary>
        private static void UpdateCheckBoxFromChildren(BetterListViewItem item) {
            // Leaf items keep their own state. Any Unchecked child clears allChecked and any
            // Checked child clears noneChecked. For children Unchecked, Checked, Unchecked both
            // flags end false and the parent becomes Indeterminate. The loop stops early once both
            // flags are false.
            if (item.ChildItems.Count != 0) {
                bool allChecked = true, noneChecked = true;
                foreach (BetterListViewItem childItem in item.ChildItems) {
                    if (childItem.CheckState == CheckState.Unchecked) {
                        allChecked = false;
                    }
                    if (childItem.CheckState == CheckState.Checked) {
                        noneChecked = false;
                    }
                    if (!allChecked && !noneChecked) {
                        break;
                    }
                }
                if (allChecked) {
                    item.CheckState = CheckState.Checked;
                } else if (noneChecked) {
                    item.CheckState = CheckState.Unchecked;
                } else {
                    item.CheckState = CheckState.Indeterminate;
                }
            }
            // Walks up the tree so that every ancestor is recomputed from its refreshed children.
            if (item.ParentItem != null) {
                UpdateCheckBoxFromChildren(item.ParentItem);
            }
        }

        /// <summary>Performs (recursive) items check states update (top-down).</summary>
        private static void UpdateCheckBoxToChildren(BetterListViewItem item) {
            // An Indeterminate item has no single state to hand down, so its children are left as
            // they are.
            if (item.CheckState == CheckState.Indeterminate) {
                return;
            }
            bool isChecked = item.Checked;
            foreach (BetterListViewItem childItem in item.ChildItems) {
                // Every descendant gets the same Checked value, depth first.
                childItem.Checked = isChecked;
                UpdateCheckBoxToChildren(childItem);
            }
        }

        /// <summary>
        /// Sets a parent's percentage Key to the integer mean of its children's percentages, then
        /// repeats for each ancestor. With children 60 and 0 the parent gets 30; with 50 and 55 it
        /// would get 52, because the division truncates.
        /// </summary>
        private static void UpdatePercentageFromChildren(BetterListViewItem item, int indexColumnPercentage) {
            int percentageSum = 0;
            int percentageCount = 0;
            foreach (BetterListViewItem childItem in item.ChildItems) {
                // Only children with this sub-item are averaged (a notes item has none). A task
                // without such children keeps its own percentage.
                if (indexColumnPercentage < childItem.SubItems.Count) {
                    // Keys are boxed shorts from AddTaskItem, so the unboxing cast has to be to
                    // short.
                    percentageSum += (short)childItem.SubItems[indexColumnPercentage].Key;
                    percentageCount++;
                }
            }
            if (percentageCount != 0) {
                // Stored back as a short so that the 'is short' test in OnDrawItem still matches.
                item.SubItems[indexColumnPercentage].Key = (short)(percentageSum / percentageCount);
            }
            if (item.ParentItem != null) {
                UpdatePercentageFromChildren(item.ParentItem, indexColumnPercentage);
            }
        }

        /// <summary>
        /// Locates the percentage column by its type rather than by a fixed index, passes that
        /// column's Index to the static overload, and throws if no such column exists.
        /// </summary>
        private void UpdatePercentageFromChildren(TaskListView listView, BetterListViewItem item) {
            foreach (TaskListViewColumnHeader columnHeader in listView.Columns) {
                if (columnHeader.ColumnType == TaskListViewColumnType.PercentDone) {
                    UpdatePercentageFromChildren(item, columnHeader.Index);
                    return;
                }
            }
            throw new ApplicationException("'Percent Done' column header not found.");
        }

        /// <summary>
        /// Creates a task row with four sub-items in column order (Priority, Date Created, % Done,
        /// urgent), whose Keys carry the typed values that the drawing code and the editors read.
        /// The row is added to the list, or to parentTaskItem if one is given. groupIndex is used
        /// only for top-level tasks; child tasks get no group and the sub-task icon.
        /// </summary>
        private BetterListViewItem AddTaskItem(TaskListView listView, string name, TaskPriority priority, DateTime? creationDate, short percentDone, int groupIndex,
            BetterListViewItem parentTaskItem
        ) {
            BetterListViewSubItem subItemTaskPriority = new BetterListViewSubItem {
                AlignHorizontal = TextAlignmentHorizontal.Center,
                Key = priority
            };

            // A missing date is stored as DateTime.MinValue in Key, with empty text; otherwise the
            // text is the short date string in the current culture.
            BetterListViewSubItem subItemDateCreated = new BetterListViewSubItem {
                AlignHorizontal = TextAlignmentHorizontal.Center,
                Key = creationDate ?? DateTime.MinValue,
                Text = creationDate == null ? String.Empty : ((DateTime)creationDate).ToShortDateString(),
                TextTrimming = TextTrimming.EllipsisCharacter,
                TextWrapping = BetterListViewTextWrapping.WordBreak
            };

            // percentDone is a short parameter, so Key holds a boxed short, which is the type that
            // OnDrawItem and the averaging code test for and cast to.
            BetterListViewSubItem subItemPercentDone = new BetterListViewSubItem {
                Key = percentDone
            };

            // Urgent priority starts with the flag set; BetterListViewMouseUp can later toggle the
            // flag independently of the priority.
            BetterListViewSubItem subItemUrgent = new BetterListViewSubItem {
                Image = (priority == TaskPriority.Urgent) ? iconUrgent : null,
                Key = (priority == TaskPriority.Urgent)
            };

            // UseItemStyleForSubItems is false so that each sub-item keeps the alignment and text
            // settings given to it above.
            BetterListViewItem taskItem = new BetterListViewItem(name) {
                Group = (parentTaskItem == null) ? listView.Groups[groupIndex] : null,
                Image = (parentTaskItem == null) ? iconTask : iconSubtask,
                TextTrimming = TextTrimming.EllipsisWord,
                UseItemStyleForSubItems = false
            };
            taskItem.SubItems.AddRange(subItemTaskPriority, subItemDateCreated, subItemPercentDone, subItemUrgent);

            if (parentTaskItem != null) {
                parentTaskItem.ChildItems.Add(taskItem);
            } else {
                listView.Items.Add(taskItem);
            }

            return taskItem;
        }

    }

}
