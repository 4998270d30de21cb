using System;
using System.IO;

namespace ComponentOwl.Samples.Tests {
    internal static class TestPaths {
        /// <summary>
        /// The checkout's root: the first folder above the test binaries that holds the solution.
        /// </summary>
        public static string RepositoryRoot {
            get {
                string folder = AppDomain.CurrentDomain.BaseDirectory;
                while (!File.Exists(Path.Combine(folder, "ComponentOwlSamples.slnx")))
                    folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar));
                return folder;
            }
        }
    }
}
