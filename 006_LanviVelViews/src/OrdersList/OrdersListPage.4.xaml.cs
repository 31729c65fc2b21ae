using LormeTia;
using LanviVel.ViewModels;
using NormeVia;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace LanviVel.Views.OrdersList
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class OrdersListPage : ContentPage
    {
        public OrdersListPage()
        {
            InitializeComponent();

            // The cast yields null unless an OrdersListViewModel is already the binding context;
            // the status message is then left unchanged.
            OrdersListViewModel? context = BindingContext as OrdersListViewModel;

            if (context != null) {
                
                // This runs once, at construction; later binding context changes don't reapply it.
                context.StatusMessageVisible = true;
            }
            
        }
    }
}
