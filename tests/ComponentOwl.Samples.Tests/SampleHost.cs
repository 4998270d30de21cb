/*
 * Builds a form at the screen's top-left corner holding the sample's content, or its component
 * when it has none, on the left, and its options panel, if any, in a 280-pixel strip to the right.
 * Show returns only after the form is shown and pending messages are pumped.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace ComponentOwl.Samples.Tests {
    /// <summary>
    /// Shows a sample as the gallery does: its content (else its component) and its options panel, in a form on the screen.
    /// </summary>
    internal static class SampleHost {
        public static Form Show(SampleControl sample, int width = 0, int height = 0) {
            // A zero or negative size takes the sample's own, at least 400 by 300: width 0 with a
            // 250-wide sample gives 400.
            Size size = new Size(width > 0 ? width : Math.Max(sample.Width, 400), height > 0 ? height : Math.Max(sample.Height, 300));
            var form = new Form { ClientSize = new Size(size.Width + 280, size.Height), StartPosition = FormStartPosition.Manual, Location = new Point(0, 0) };
            Control content = sample.ContentControl ?? sample.Component;
            content.Bounds = new Rectangle(0, 0, size.Width, size.Height);
            form.Controls.Add(content);
            if (sample.OptionsControl != null) {
                sample.OptionsControl.Location = new Point(size.Width + 8, 0);
                form.Controls.Add(sample.OptionsControl);
            }
            form.Show();
            Application.DoEvents();
            return form;
        }

        public static T Named<T>(Control parent, string name) where T : Control {
            // Single throws unless exactly one nested control of type T has the name.
            return GalleryTests.Find<T>(parent).Single(control => control.Name == name);
        }

        // The control as it paints itself.
        public static Bitmap Paint(Control control) {
            var bitmap = new Bitmap(control.Width, control.Height, PixelFormat.Format32bppArgb);
            using (Graphics graphics = Graphics.FromImage(bitmap)) {
                // OnPaint is protected, so it is invoked by reflection, clipped to the client
                // rectangle; the caller owns and disposes the returned bitmap.
                typeof(Control).GetMethod("OnPaint", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(control, new object[] { new PaintEventArgs(graphics, control.ClientRectangle) });
            }
            return bitmap;
        }
    }
}
