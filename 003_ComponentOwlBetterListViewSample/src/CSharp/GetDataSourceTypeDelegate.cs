/*
 * Callback type taking no arguments and returning a DataSourceType value.
 */
namespace ComponentOwl.BetterListView.Samples.CSharp {
    internal delegate DataSourceType GetDataSourceTypeDelegate();
}
