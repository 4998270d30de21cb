using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

namespace ComponentOwl.Samples.Tests {
    /// <summary>
    /// Sends a user's mouse and keyboard input to a control through its own On... handlers, as Windows Forms does.
    /// </summary>
    internal static class UserInput {
        private static void Raise(Control control, string handler, object eventArgs) {
            typeof(Control).GetMethod(handler, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(control, new[] { eventArgs });
        }

        public static Point Middle(Rectangle rectangle) {
            return new Point(rectangle.Left + rectangle.Width / 2, rectangle.Top + rectangle.Height / 2);
        }

        public static void Click(Control control, Point location, MouseButtons button = MouseButtons.Left) {
            var args = new MouseEventArgs(button, 1, location.X, location.Y, 0);
            Raise(control, "OnMouseDown", args);
            Raise(control, "OnMouseUp", args);
            Raise(control, "OnClick", args);
            Raise(control, "OnMouseClick", args);
        }

        public static void DoubleClick(Control control, Point location) {
            // The pointer is where the user double-clicks: handlers read it from Control.MousePosition.
            if (control.IsHandleCreated)
                Cursor.Position = control.PointToScreen(location);
            Click(control, location);
            var args = new MouseEventArgs(MouseButtons.Left, 2, location.X, location.Y, 0);
            Raise(control, "OnMouseDown", args);
            Raise(control, "OnDoubleClick", args);
            Raise(control, "OnMouseDoubleClick", args);
            Raise(control, "OnMouseUp", args);
        }

        /// <summary>
        /// A drag with the left button from one point of the control to another: down, moves, up.
        /// </summary>
        public static void Drag(Control control, Point from, Point to) {
            Raise(control, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, from.X, from.Y, 0));
            const int steps = 4;
            for (int step = 1; step <= steps; step++) {
                Point point = new Point(from.X + (to.X - from.X) * step / steps, from.Y + (to.Y - from.Y) * step / steps);
                Raise(control, "OnMouseMove", new MouseEventArgs(MouseButtons.Left, 0, point.X, point.Y, 0));
            }
            Raise(control, "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, to.X, to.Y, 0));
        }

        /// <summary>
        /// Dragged data entering the control and dropped at a point of it, as the system's drag loop
        /// reports it (screen coordinates); returns the effect of the drop.
        /// </summary>
        public static DragDropEffects Drop(Control control, Point point, IDataObject data, DragDropEffects allowedEffects) {
            Point screen = control.PointToScreen(point);
            var args = new DragEventArgs(data, 0, screen.X, screen.Y, allowedEffects, DragDropEffects.None);
            Raise(control, "OnDragEnter", args);
            Raise(control, "OnDragOver", args);
            Raise(control, "OnDragDrop", args);
            return args.Effect;
        }

        public static void Key(Control control, Keys key) {
            Raise(control, "OnKeyDown", new KeyEventArgs(key));
            Raise(control, "OnKeyUp", new KeyEventArgs(key));
        }
    }
}
