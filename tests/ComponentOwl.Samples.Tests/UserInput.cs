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

        public static void Key(Control control, Keys key) {
            Raise(control, "OnKeyDown", new KeyEventArgs(key));
            Raise(control, "OnKeyUp", new KeyEventArgs(key));
        }
    }
}
