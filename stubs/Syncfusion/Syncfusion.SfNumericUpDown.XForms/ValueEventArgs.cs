// Stand-in for Syncfusion.SfNumericUpDown.XForms.ValueEventArgs (Syncfusion.SfNumericUpDown.XForms, not served here).
using System;

namespace Syncfusion.SfNumericUpDown.XForms
{
    public class ValueEventArgs : EventArgs
    {
        public ValueEventArgs(object value) => Value = value;

        public object Value { get; }
    }
}
