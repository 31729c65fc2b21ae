/*
 * Code-behind for a Xamarin.Forms ContentView whose layout comes from its build-time compiled
 * XAML.
 */
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrdersList
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrdersListButtonsView_Phone : ContentView
    {
        public OrdersListButtonsView_Phone()
        {
            // Builds the children declared in XAML, so it must run before they are used.
            InitializeComponent();
        }
    }
}
