// Stand-in for Syncfusion.ListView.XForms.SelectionMode (Syncfusion.SfListView.XForms, not served here).

namespace Syncfusion.ListView.XForms
{
    public enum SelectionMode
    {
        None,
        Single,
        SingleDeselect,
        Multiple
    }
}
