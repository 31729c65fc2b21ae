// Stand-in for Syncfusion.ListView.XForms.LinearLayout (Syncfusion.SfListView.XForms, not served here): how SfListView lays its item views out.
using Xamarin.Forms;

namespace Syncfusion.ListView.XForms
{
    public class LinearLayout : LayoutBase
    {
    }
}
