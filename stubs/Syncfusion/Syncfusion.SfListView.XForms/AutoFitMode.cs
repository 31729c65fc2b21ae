// Stand-in for Syncfusion.ListView.XForms.AutoFitMode (Syncfusion.SfListView.XForms, not served here).

namespace Syncfusion.ListView.XForms
{
    public enum AutoFitMode
    {
        None,
        Height,
        DynamicHeight
    }
}
