/*
 * Xamarin.Forms view whose layout is defined in XAML, compiled at build time; the class only loads
 * it.
 */
namespace LanviVel.Views.OrderEntry.GuestCheck
{
    using NormeVia.ViewModels.OrderEntry;
    using Xamarin.Forms;
    using Xamarin.Forms.Xaml;

    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrderInfoView : ContentView
    {
        public OrderInfoView()
        {
            // Generated from the XAML; without this call the view renders empty.
            InitializeComponent();
        }
    }
}
