// Stand-in for the enums of Syncfusion.ListView.XForms (Syncfusion.SfListView.XForms, not served here).
namespace Syncfusion.ListView.XForms
{
    public enum SelectionMode
    {
        None,
        Single,
        SingleDeselect,
        Multiple
    }

    public enum AutoFitMode
    {
        None,
        Height,
        DynamicHeight
    }

    public enum Orientation
    {
        Vertical,
        Horizontal
    }
}
