/*
 * Code-behind for a content view whose XAML is compiled at build time and holds all its layout.
 */
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrdersList
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrdersListTransfer_Phone : Xamarin.Forms.ContentView
    {
        public OrdersListTransfer_Phone()
        {
            // Builds the children defined in the markup, so named elements stay null until this
            // runs.
            InitializeComponent();
        }
    }
}
