// Stand-in for Syncfusion.ListView.XForms.ItemSelectionChangedEventArgs (Syncfusion.SfListView.XForms, not served here).
using System;
using System.Collections.Generic;

namespace Syncfusion.ListView.XForms
{
    public class ItemSelectionChangedEventArgs : EventArgs
    {
        public ItemSelectionChangedEventArgs(IList<object> addedItems, IList<object> removedItems)
        {
            AddedItems = addedItems;
            RemovedItems = removedItems;
        }

        public IList<object> AddedItems { get; }
        public IList<object> RemovedItems { get; }
    }
}
