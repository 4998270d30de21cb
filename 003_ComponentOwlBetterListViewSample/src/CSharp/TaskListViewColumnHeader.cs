/*
 * A column header that records which task field its column shows, so that code can find columns by
 * ColumnType instead of by position; every instance is created with a hoverable style that has a
 * menu.
 */
namespace ComponentOwl.BetterListView.Samples.CSharp {
    internal sealed class TaskListViewColumnHeader : BetterListViewColumnHeader {

        private TaskListViewColumnType columnType;

        public TaskListViewColumnType ColumnType {
            get {
                return columnType;
            }
            set {
                columnType = value;
            }
        }

        public TaskListViewColumnHeader(TaskListViewColumnType columnType, string text, int width)
            : base(text, width) {
            this.columnType = columnType;
            this.Style = BetterListViewColumnHeaderStyle.Menu | BetterListViewColumnHeaderStyle.Hoverable;
        }

    }

}
