// Stand-in for Syncfusion.SfNumericTextBox.XForms.ValueEventArgs (Syncfusion.SfNumericTextBox.XForms, not served here).
using System;

namespace Syncfusion.SfNumericTextBox.XForms
{
    public class ValueEventArgs : EventArgs
    {
        public ValueEventArgs(object value) => Value = value;

        public object Value { get; }
    }
}
