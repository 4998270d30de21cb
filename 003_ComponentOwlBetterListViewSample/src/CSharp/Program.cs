/*
 * Entry point: enables visual styles, sets the GDI-based text rendering default, then runs
 * MainForm until it closes.
 */
using System.Windows.Forms;

namespace ComponentOwl.BetterListView.Samples.CSharp {

    internal static class Program {

        internal const string GroupMainFeatures = "Main features";
        internal const string GroupOtherFeatures = "Other features";
        internal const string GroupUseCases = "Use cases";

        [System.STAThread]
        static void Main() {
            Application.EnableVisualStyles();
            // This must run before any window is created.
            Application.SetCompatibleTextRenderingDefault( false );
            Application.Run( new MainForm() );
        }

    }

}
