// Stand-in for Syncfusion.SfNumericTextBox.XForms.SpinButtonsPlacement (Syncfusion.SfNumericTextBox.XForms, not served here).

namespace Syncfusion.SfNumericTextBox.XForms
{
    public enum SpinButtonsPlacement
    {
        None,
        OnRight,
        OnLeft
    }
}
