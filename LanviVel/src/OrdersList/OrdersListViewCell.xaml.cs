using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrdersList
{
    /// <summary>
    /// One order of the tablet orders list; its BindingContext is the order shown.
    /// </summary>
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrdersListViewCell : ContentView
    {
        public OrdersListViewCell()
        {
            InitializeComponent();
        }
    }
}
