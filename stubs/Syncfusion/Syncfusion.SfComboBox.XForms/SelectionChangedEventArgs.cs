// Stand-in for Syncfusion.XForms.ComboBox.SelectionChangedEventArgs (Syncfusion.SfComboBox.XForms, not served here).
using System;

namespace Syncfusion.XForms.ComboBox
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
