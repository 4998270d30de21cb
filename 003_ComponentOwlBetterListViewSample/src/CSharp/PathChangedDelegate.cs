/*
 * Public callback type taking one path string and returning nothing.
 */
namespace ComponentOwl.BetterListView.Samples.CSharp {
    public delegate void PathChangedDelegate(string path);
}
