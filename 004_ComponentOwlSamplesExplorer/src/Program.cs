using System;
using System.Windows.Forms;


namespace ComponentOwl.SamplesExplorer {

    internal static class Program {

        /// <summary>
        /// Windows Forms needs a single-threaded apartment for OLE features such as the clipboard
        /// and drag and drop, which the samples use.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles() ;
            Application.SetCompatibleTextRenderingDefault( false ) ;
            Application.Run( new ExplorerForm() ) ;
        }

    }

}
