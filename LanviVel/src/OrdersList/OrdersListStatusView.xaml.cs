/*
 * Backs a XAML-compiled content view; constructing it only loads the layout defined in markup.
 */
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrdersList
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrdersListStatusView : ContentView
    {
        public OrdersListStatusView()
        {
            // Fields for named XAML elements stay null until this call assigns them.
            InitializeComponent();
        }
    }
}
