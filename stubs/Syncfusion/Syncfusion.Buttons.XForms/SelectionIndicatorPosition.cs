// Stand-in for Syncfusion.XForms.Buttons.SelectionIndicatorPosition (Syncfusion.Buttons.XForms, not served here).

namespace Syncfusion.XForms.Buttons
{
    public enum SelectionIndicatorPosition
    {
        Fill,
        Top,
        Bottom,
        Border
    }
}
