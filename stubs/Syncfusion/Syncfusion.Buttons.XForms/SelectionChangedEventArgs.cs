// Stand-in for Syncfusion.XForms.Buttons.SelectionChangedEventArgs (Syncfusion.Buttons.XForms, not served here).
using System;

namespace Syncfusion.XForms.Buttons
{
    /// <summary>
    /// Holds the old and new selection as integers.
    /// </summary>
    public class SelectionChangedEventArgs : EventArgs
    {
        public SelectionChangedEventArgs(int oldValue, int newValue)
        {
            OldValue = oldValue;
            NewValue = newValue;
        }

        public int OldValue { get; }
        public int NewValue { get; }
    }
}
