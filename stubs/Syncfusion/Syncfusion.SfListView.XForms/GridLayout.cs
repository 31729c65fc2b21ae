// Stand-in for Syncfusion.ListView.XForms.GridLayout (Syncfusion.SfListView.XForms, not served here): how SfListView lays its item views out.
using Xamarin.Forms;

namespace Syncfusion.ListView.XForms
{
    public class GridLayout : LayoutBase
    {
        public static readonly BindableProperty SpanCountProperty =
            BindableProperty.Create(nameof(SpanCount), typeof(int), typeof(GridLayout), 2,
                propertyChanged: (b, o, n) => ((GridLayout)b).OnLayoutChanged());

        public int SpanCount { get => (int)GetValue(SpanCountProperty); set => SetValue(SpanCountProperty, value); }
    }
}
