/*
 * A Xamarin.Forms content view whose compiled XAML markup is loaded by the constructor; it adds no
 * behaviour.
 */
using System.Runtime.CompilerServices;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrdersList
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrdersListStatusView_Phone : ContentView
    {
        public OrdersListStatusView_Phone()
        {
            // Builds the child elements from the XAML, so named elements stay null until this
            // runs.
            InitializeComponent();
        }
    }
}
