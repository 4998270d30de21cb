/*
 * A combo box editor for priority cells: it lists every TaskPriority value, selects the cell's
 * current Key when editing starts, and writes the chosen value back to Key.
 */
using System;
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp {
    internal sealed class TaskPriorityEmbeddedControl : BetterListViewComboBoxEmbeddedControl {

        public TaskPriorityEmbeddedControl() {
            BeginUpdate();
            // DropDownList style only accepts values from the list, so the selected item is one of
            // the TaskPriority values added below.
            DropDownStyle = ComboBoxStyle.DropDownList;
            foreach (TaskPriority taskPriority in Enum.GetValues(typeof(TaskPriority))) {
                Items.Add(taskPriority);
            }
            EndUpdate();
        }

        public override void GetData(BetterListViewSubItem subItem, string label) {
            SelectedItem = (TaskPriority)subItem.Key;
        }

        public override void SetData(BetterListViewSubItem subItem, string label) {
            subItem.Key = (TaskPriority)SelectedItem;
        }

    }

}
