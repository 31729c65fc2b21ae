// Stand-in for Syncfusion.SfAutoComplete.XForms.SelectionChangedEventArgs (Syncfusion.SfAutoComplete.XForms, not served here).
using System;

namespace Syncfusion.SfAutoComplete.XForms
{
    /// <summary>
    /// Holds the selected value and the removed items as objects.
    /// </summary>
    public class SelectionChangedEventArgs : EventArgs
    {
        public SelectionChangedEventArgs(object value, object removedItems)
        {
            Value = value;
            RemovedItems = removedItems;
        }

        public object Value { get; }
        public object RemovedItems { get; }
    }
}
