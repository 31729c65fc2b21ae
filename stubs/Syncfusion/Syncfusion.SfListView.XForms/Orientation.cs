// Stand-in for Syncfusion.ListView.XForms.Orientation (Syncfusion.SfListView.XForms, not served here).

namespace Syncfusion.ListView.XForms
{
    public enum Orientation
    {
        Vertical,
        Horizontal
    }
}
