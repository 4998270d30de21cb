/*
 * List view that skips painting the text, image and selection of any item whose Tag is the boolean
 * false, so the item stays laid out but looks empty.
 */
using System.Windows.Forms;
using System.ComponentModel;
using ComponentOwl.BetterListView;


namespace ComponentOwl.BetterListView.Samples.CSharp
{
    [ToolboxItem(false)]
    internal sealed class InvisibleItemListView : BetterListView
    {
        protected override void OnDrawItem(BetterListViewDrawItemEventArgs eventArgs)
        {
            if (eventArgs.Item.Tag is bool && !(bool)eventArgs.Item.Tag)
            {
                eventArgs.DrawText = false;
                eventArgs.DrawImage = false;
                eventArgs.DrawSelection = false;
            }
            base.OnDrawItem(eventArgs);
        }
    }
}
