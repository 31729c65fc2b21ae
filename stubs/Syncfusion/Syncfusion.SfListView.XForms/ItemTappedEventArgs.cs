// Stand-in for Syncfusion.ListView.XForms.ItemTappedEventArgs (Syncfusion.SfListView.XForms, not served here).
using System;
using System.Collections.Generic;

namespace Syncfusion.ListView.XForms
{
    public class ItemTappedEventArgs : EventArgs
    {
        public ItemTappedEventArgs(object itemData, int position)
        {
            ItemData = itemData;
            Position = position;
        }

        public object ItemData { get; }
        public int Position { get; }
        public bool Handled { get; set; }
    }
}
